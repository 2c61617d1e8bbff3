Imports ETGWCommonApp.ChoiceList1
Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DispersePointsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DispersePointsWizard))
        Me.WizardControl = New NorlaTro.Wizard()
        Me.IntroPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.LayerComboBox = New System.Windows.Forms.ComboBox()
        Me.SelectLayerLabel = New System.Windows.Forms.Label()
        Me.ClassLabel = New System.Windows.Forms.Label()
        Me.ResultPage = New NorlaTro.WizardPage()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DispersionMethodGroup = New System.Windows.Forms.GroupBox()
        Me.RandomOption = New System.Windows.Forms.RadioButton()
        Me.RegularOption = New System.Windows.Forms.RadioButton()
        Me.WizardControl.SuspendLayout()
        Me.IntroPage.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.DispersionMethodGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.IntroPage)
        Me.WizardControl.Controls.Add(Me.ResultPage)
        Me.WizardControl.HelpTitle = "Geo Wizards Title"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "WizardControl"
        Dim pageIndex1 As Integer = Me.WizardControl.Pages.Add(Me.IntroPage)
        Dim pageIndex2 As Integer = Me.WizardControl.Pages.Add(Me.ResultPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'IntroPage
        '
        Me.IntroPage.BackEnabled = True
        Me.IntroPage.Controls.Add(Me.cmdResultShape)
        Me.IntroPage.Controls.Add(Me.txtResult)
        Me.IntroPage.Controls.Add(Me.LayerComboBox)
        Me.IntroPage.Controls.Add(Me.SelectLayerLabel)
        Me.IntroPage.Controls.Add(Me.ClassLabel)
        Me.IntroPage.FinishEnabled = False
        Me.IntroPage.HelpText = resources.GetString("WizardPage1.HelpText")
        Me.IntroPage.Location = New System.Drawing.Point(0, 50)
        Me.IntroPage.Name = "IntroPage"
        Me.IntroPage.NextEnabled = False
        Me.IntroPage.Size = New System.Drawing.Size(285, 200)
        Me.IntroPage.TabIndex = 21
        Me.IntroPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = "LayerComboBox"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'SelectLayerLabel
        '
        Me.SelectLayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SelectLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SelectLayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SelectLayerLabel.Location = New System.Drawing.Point(15, 105)
        Me.SelectLayerLabel.Name = "SelectLayerLabel"
        Me.SelectLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SelectLayerLabel.Size = New System.Drawing.Size(254, 17)
        Me.SelectLayerLabel.TabIndex = 16
        Me.SelectLayerLabel.Text = "file name"
        Me.SelectLayerLabel.Visible = False
        '
        'ClassLabel
        '
        Me.ClassLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ClassLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ClassLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClassLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ClassLabel.Location = New System.Drawing.Point(15, 25)
        Me.ClassLabel.Name = "ClassLabel"
        Me.ClassLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ClassLabel.Size = New System.Drawing.Size(209, 17)
        Me.ClassLabel.TabIndex = 15
        Me.ClassLabel.Text = "Please select Point Layer and set Distance"
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.DispersionMethodGroup)
        Me.ResultPage.Controls.Add(Me.UnitsLabel)
        Me.ResultPage.Controls.Add(Me.ToleranceTextBox)
        Me.ResultPage.Controls.Add(Me.Label3)
        Me.ResultPage.FinishEnabled = True
        Me.ResultPage.HelpText = resources.GetString("WizardPage2.HelpText")
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "ResultPage"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 23
        Me.ResultPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(174, 59)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = "units."
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(18, 56)
        Me.ToleranceTextBox.Name = "ToleranceTextBox"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(150, 20)
        Me.ToleranceTextBox.TabIndex = 27
        Me.ToleranceTextBox.Text = "1"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(217, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Please set Distance and Distance units"
        '
        'DispersionMethodGroup
        '
        Me.DispersionMethodGroup.Controls.Add(Me.RegularOption)
        Me.DispersionMethodGroup.Controls.Add(Me.RandomOption)
        Me.DispersionMethodGroup.Location = New System.Drawing.Point(18, 110)
        Me.DispersionMethodGroup.Name = "DispersionMethodGroup"
        Me.DispersionMethodGroup.Size = New System.Drawing.Size(245, 47)
        Me.DispersionMethodGroup.TabIndex = 29
        Me.DispersionMethodGroup.TabStop = False
        Me.DispersionMethodGroup.Text = "Method"
        '
        'RandomOption
        '
        Me.RandomOption.AutoSize = True
        Me.RandomOption.Checked = True
        Me.RandomOption.Location = New System.Drawing.Point(22, 19)
        Me.RandomOption.Name = "RandomOption"
        Me.RandomOption.Size = New System.Drawing.Size(65, 17)
        Me.RandomOption.TabIndex = 0
        Me.RandomOption.TabStop = True
        Me.RandomOption.Text = "Random"
        Me.RandomOption.UseVisualStyleBackColor = True
        '
        'RegularOption
        '
        Me.RegularOption.AutoSize = True
        Me.RegularOption.Location = New System.Drawing.Point(159, 19)
        Me.RegularOption.Name = "RegularOption"
        Me.RegularOption.Size = New System.Drawing.Size(62, 17)
        Me.RegularOption.TabIndex = 1
        Me.RegularOption.TabStop = True
        Me.RegularOption.Text = "Regular"
        Me.RegularOption.UseVisualStyleBackColor = True
        '
        'DispersePointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "DispersePointsWizard"
        Me.Text = "Disperse Points"
        Me.WizardControl.ResumeLayout(False)
        Me.IntroPage.ResumeLayout(False)
        Me.IntroPage.PerformLayout()
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.DispersionMethodGroup.ResumeLayout(False)
        Me.DispersionMethodGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents IntroPage As NorlaTro.WizardPage
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents SelectLayerLabel As System.Windows.Forms.Label
    Public WithEvents ClassLabel As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DispersionMethodGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RegularOption As System.Windows.Forms.RadioButton
    Friend WithEvents RandomOption As System.Windows.Forms.RadioButton
End Class
End Namespace
