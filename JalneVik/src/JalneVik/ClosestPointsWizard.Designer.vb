Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClosestPointsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClosestPointsWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.MainPage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.CutOffTextBox = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.OptionRadioButton = New System.Windows.Forms.RadioButton
        Me.WizardControl.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.MainPage)
        Me.WizardControl.HelpTitle = App.ResourceLoader.GetString(30678)
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.MainPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'MainPage
        '
        Me.MainPage.BackEnabled = True
        Me.MainPage.Controls.Add(Me.OptionRadioButton)
        Me.MainPage.Controls.Add(Me.UnitsLabel)
        Me.MainPage.Controls.Add(Me.CutOffTextBox)
        Me.MainPage.Controls.Add(Me.labS2)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.cmbLay)
        Me.MainPage.Controls.Add(Me.labS1)
        Me.MainPage.Controls.Add(Me.labS0)
        Me.MainPage.FinishEnabled = False
        Me.MainPage.HelpText = resources.GetString("WizardPage1.HelpText")
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = "WizardPage1"
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(164, 133)
        Me.UnitsLabel.Name = "Label1"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 31
        Me.UnitsLabel.Text = "Units"
        Me.UnitsLabel.Visible = False
        '
        'CutOffTextBox
        '
        Me.CutOffTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CutOffTextBox.Location = New System.Drawing.Point(16, 130)
        Me.CutOffTextBox.Name = "txtCutOff"
        Me.CutOffTextBox.Size = New System.Drawing.Size(142, 20)
        Me.CutOffTextBox.TabIndex = 30
        Me.CutOffTextBox.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 111)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(217, 17)
        Me.labS2.TabIndex = 29
        Me.labS2.Text = "Max search distance (optional)"
        Me.labS2.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(242, 79)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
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
        Me.txtResult.Location = New System.Drawing.Point(16, 79)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 31)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 61)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Result Shapefile"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Input Line Layers"
        '
        'OptionRadioButton
        '
        Me.OptionRadioButton.AutoSize = True
        Me.OptionRadioButton.Location = New System.Drawing.Point(18, 165)
        Me.OptionRadioButton.Name = "opOption"
        Me.OptionRadioButton.Size = New System.Drawing.Size(90, 17)
        Me.OptionRadioButton.TabIndex = 32
        Me.OptionRadioButton.TabStop = True
        Me.OptionRadioButton.Text = "without links"
        Me.OptionRadioButton.UseVisualStyleBackColor = True
        '
        'ClosestPointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ClosestPointsWizard"
        Me.Text = "Connect Line Ends to Closest Points"
        Me.WizardControl.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents CutOffTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents OptionRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
