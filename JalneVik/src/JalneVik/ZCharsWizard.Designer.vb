Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZCharsWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZCharsWizard))
        Me.WizardHost = New NorlaTro.Wizard()
        Me.MainPage = New NorlaTro.WizardPage()
        Me.AngleLabel = New System.Windows.Forms.Label()
        Me.LinearLabel = New System.Windows.Forms.Label()
        Me.LinearTextBox = New System.Windows.Forms.TextBox()
        Me.AngleTextBox = New System.Windows.Forms.TextBox()
        Me.NoDataTextBox = New System.Windows.Forms.TextBox()
        Me.NewOptionButton = New System.Windows.Forms.RadioButton()
        Me.SameOptionButton = New System.Windows.Forms.RadioButton()
        Me.ModeLabel = New System.Windows.Forms.Label()
        Me.DistanceLabel = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.LayerComboBox = New System.Windows.Forms.ComboBox()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.LayerLabel = New System.Windows.Forms.Label()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WizardHost.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardHost
        '
        Me.WizardHost.Controls.Add(Me.MainPage)
        Me.WizardHost.HelpTitle = "Help about spatial filtering"
        Me.WizardHost.Location = New System.Drawing.Point(12, 12)
        Me.WizardHost.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardHost.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardHost.Name = "Wizard1"
        Me.WizardHost.Pages.Add(Me.MainPage)
        Me.WizardHost.Size = New System.Drawing.Size(460, 290)
        Me.WizardHost.StartItemIndex = 0
        Me.WizardHost.TabIndex = 0
        '
        'MainPage
        '
        Me.MainPage.BackEnabled = True
        Me.MainPage.Controls.Add(Me.AngleLabel)
        Me.MainPage.Controls.Add(Me.LinearLabel)
        Me.MainPage.Controls.Add(Me.LinearTextBox)
        Me.MainPage.Controls.Add(Me.AngleTextBox)
        Me.MainPage.Controls.Add(Me.NoDataTextBox)
        Me.MainPage.Controls.Add(Me.NewOptionButton)
        Me.MainPage.Controls.Add(Me.SameOptionButton)
        Me.MainPage.Controls.Add(Me.ModeLabel)
        Me.MainPage.Controls.Add(Me.DistanceLabel)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.LayerComboBox)
        Me.MainPage.Controls.Add(Me.ResultLabel)
        Me.MainPage.Controls.Add(Me.LayerLabel)
        Me.MainPage.FinishEnabled = True
        Me.MainPage.HelpText = "In order to open the help about the dialogs of this wizard step, please click in " & _
            "the ""What's This?"" ("
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = "WizardPage1"
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'AngleLabel
        '
        Me.AngleLabel.BackColor = System.Drawing.SystemColors.Control
        Me.AngleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AngleLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AngleLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AngleLabel.Location = New System.Drawing.Point(145, 80)
        Me.AngleLabel.Name = "lblAng"
        Me.AngleLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AngleLabel.Size = New System.Drawing.Size(99, 17)
        Me.AngleLabel.TabIndex = 39
        Me.AngleLabel.Text = "Cells Max Angle"
        Me.AngleLabel.Visible = False
        '
        'LinearLabel
        '
        Me.LinearLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LinearLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LinearLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinearLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LinearLabel.Location = New System.Drawing.Point(15, 80)
        Me.LinearLabel.Name = "lblLin"
        Me.LinearLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinearLabel.Size = New System.Drawing.Size(91, 17)
        Me.LinearLabel.TabIndex = 38
        Me.LinearLabel.Text = "Cells Max Lenght"
        Me.LinearLabel.Visible = False
        '
        'LinearTextBox
        '
        Me.LinearTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.LinearTextBox.Location = New System.Drawing.Point(110, 77)
        Me.LinearTextBox.Name = "txtLin"
        Me.LinearTextBox.Size = New System.Drawing.Size(30, 20)
        Me.LinearTextBox.TabIndex = 37
        Me.LinearTextBox.Text = "5"
        Me.LinearTextBox.Visible = False
        '
        'AngleTextBox
        '
        Me.AngleTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.AngleTextBox.Location = New System.Drawing.Point(245, 77)
        Me.AngleTextBox.Name = "txtAng"
        Me.AngleTextBox.Size = New System.Drawing.Size(30, 20)
        Me.AngleTextBox.TabIndex = 36
        Me.AngleTextBox.Text = "5"
        Me.AngleTextBox.Visible = False
        '
        'NoDataTextBox
        '
        Me.NoDataTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NoDataTextBox.Location = New System.Drawing.Point(170, 102)
        Me.NoDataTextBox.Name = "txtNodata"
        Me.NoDataTextBox.Size = New System.Drawing.Size(105, 20)
        Me.NoDataTextBox.TabIndex = 35
        Me.NoDataTextBox.Text = "999999"
        Me.NoDataTextBox.Visible = False
        '
        'NewOptionButton
        '
        Me.NewOptionButton.AutoSize = True
        Me.NewOptionButton.Location = New System.Drawing.Point(102, 151)
        Me.NewOptionButton.Name = "opNew"
        Me.NewOptionButton.Size = New System.Drawing.Size(167, 17)
        Me.NewOptionButton.TabIndex = 31
        Me.NewOptionButton.Text = "Create new feature class"
        Me.NewOptionButton.UseVisualStyleBackColor = True
        Me.NewOptionButton.Visible = False
        '
        'SameOptionButton
        '
        Me.SameOptionButton.AutoSize = True
        Me.SameOptionButton.Checked = True
        Me.SameOptionButton.Location = New System.Drawing.Point(18, 151)
        Me.SameOptionButton.Name = "opSame"
        Me.SameOptionButton.Size = New System.Drawing.Size(77, 17)
        Me.SameOptionButton.TabIndex = 30
        Me.SameOptionButton.TabStop = True
        Me.SameOptionButton.Text = "Overwrite"
        Me.SameOptionButton.UseVisualStyleBackColor = True
        Me.SameOptionButton.Visible = False
        '
        'ModeLabel
        '
        Me.ModeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ModeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ModeLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ModeLabel.Location = New System.Drawing.Point(15, 105)
        Me.ModeLabel.Name = "labS2"
        Me.ModeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ModeLabel.Size = New System.Drawing.Size(149, 17)
        Me.ModeLabel.TabIndex = 29
        Me.ModeLabel.Text = "No Data Value"
        Me.ModeLabel.Visible = False
        '
        'DistanceLabel
        '
        Me.DistanceLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DistanceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DistanceLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DistanceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DistanceLabel.Location = New System.Drawing.Point(15, 60)
        Me.DistanceLabel.Name = "labS1"
        Me.DistanceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DistanceLabel.Size = New System.Drawing.Size(213, 17)
        Me.DistanceLabel.TabIndex = 28
        Me.DistanceLabel.Text = "Cell Size in Pixels"
        Me.DistanceLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(250, 173)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 27
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        Me.cmdResultShape.Visible = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 174)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(229, 20)
        Me.txtResult.TabIndex = 26
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 30)
        Me.LayerComboBox.Name = "cmbLay"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(260, 22)
        Me.LayerComboBox.TabIndex = 25
        '
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 130)
        Me.ResultLabel.Name = "labS3"
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 24
        Me.ResultLabel.Text = "Save Result in existing theme-layer"
        Me.ResultLabel.Visible = False
        '
        'LayerLabel
        '
        Me.LayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerLabel.Location = New System.Drawing.Point(15, 15)
        Me.LayerLabel.Name = "labS0"
        Me.LayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerLabel.Size = New System.Drawing.Size(213, 17)
        Me.LayerLabel.TabIndex = 23
        Me.LayerLabel.Text = "Calculate Z Characteristics on cell group:"
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Fields"
        Me.NameColumn.Name = "colField"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NameColumn.Width = 80
        '
        'PathColumn
        '
        Me.PathColumn.HeaderText = "Merge_Function"
        Me.PathColumn.Name = "Statistisc"
        Me.PathColumn.ReadOnly = True
        Me.PathColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.PathColumn.Width = 150
        '
        'IdColumn
        '
        Me.IdColumn.HeaderText = "Merge_Rule"
        Me.IdColumn.Name = "StatisticsSimb"
        Me.IdColumn.ReadOnly = True
        Me.IdColumn.Visible = False
        Me.IdColumn.Width = 80
        '
        'ZCharsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardHost)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ZCharsWizard"
        Me.Text = "Calculate Z Characteristics Wizard"
        Me.WizardHost.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardHost As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents LayerLabel As System.Windows.Forms.Label
    Public WithEvents DistanceLabel As System.Windows.Forms.Label
    Public WithEvents ModeLabel As System.Windows.Forms.Label
    Friend WithEvents NewOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents SameOptionButton As System.Windows.Forms.RadioButton
    Public WithEvents AngleLabel As System.Windows.Forms.Label
    Public WithEvents LinearLabel As System.Windows.Forms.Label
    Friend WithEvents LinearTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AngleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NoDataTextBox As System.Windows.Forms.TextBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
End Class
End Namespace
