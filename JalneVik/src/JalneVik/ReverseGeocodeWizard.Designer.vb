Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReverseGeocodeWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReverseGeocodeWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.FourthFieldCombo = New System.Windows.Forms.ComboBox
        Me.ThirdFieldCombo = New System.Windows.Forms.ComboBox
        Me.SecondFieldCombo = New System.Windows.Forms.ComboBox
        Me.FourthFieldLabel = New System.Windows.Forms.Label
        Me.ThirdFieldLabel = New System.Windows.Forms.Label
        Me.SecondFieldLabel = New System.Windows.Forms.Label
        Me.FirstFieldCombo = New System.Windows.Forms.ComboBox
        Me.FirstFieldLabel = New System.Windows.Forms.Label
        Me.OptionTypeThree = New System.Windows.Forms.RadioButton
        Me.OptionTypeTwo = New System.Windows.Forms.RadioButton
        Me.OptionTypeOne = New System.Windows.Forms.RadioButton
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceBox = New System.Windows.Forms.TextBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.FieldsPage = New NorlaTro.WizardPage
        Me.FieldsGroup = New System.Windows.Forms.GroupBox
        Me.RestFieldsList = New System.Windows.Forms.ListBox
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.FieldsPage.SuspendLayout()
        Me.FieldsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.Controls.Add(Me.FieldsPage)
        Me.MainWizard.HelpTitle = "ToolBar"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Pages.Add(Me.FieldsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmbLay1)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS2)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "Read before using this tool"
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "LayerPage"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'cmbLay1
        '
        Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay1.Location = New System.Drawing.Point(15, 100)
        Me.cmbLay1.Name = "cmbLay1"
        Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay1.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay1.TabIndex = 21
        Me.cmbLay1.Visible = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 80)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 20
        Me.labS1.Text = "Address File"
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 161)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 162)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 141)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 16
        Me.labS2.Text = "Save result as"
        Me.labS2.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Input Table"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.OptionsGroup)
        Me.OptionsPage.Controls.Add(Me.UnitsLabel)
        Me.OptionsPage.Controls.Add(Me.ToleranceBox)
        Me.OptionsPage.Controls.Add(Me.labS3)
        Me.OptionsPage.FinishEnabled = False
        Me.OptionsPage.HelpText = "Read before using this tool"
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "OptionsPage"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.FourthFieldCombo)
        Me.OptionsGroup.Controls.Add(Me.ThirdFieldCombo)
        Me.OptionsGroup.Controls.Add(Me.SecondFieldCombo)
        Me.OptionsGroup.Controls.Add(Me.FourthFieldLabel)
        Me.OptionsGroup.Controls.Add(Me.ThirdFieldLabel)
        Me.OptionsGroup.Controls.Add(Me.SecondFieldLabel)
        Me.OptionsGroup.Controls.Add(Me.FirstFieldCombo)
        Me.OptionsGroup.Controls.Add(Me.FirstFieldLabel)
        Me.OptionsGroup.Controls.Add(Me.OptionTypeThree)
        Me.OptionsGroup.Controls.Add(Me.OptionTypeTwo)
        Me.OptionsGroup.Controls.Add(Me.OptionTypeOne)
        Me.OptionsGroup.Location = New System.Drawing.Point(6, 55)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(273, 139)
        Me.OptionsGroup.TabIndex = 33
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Input address format"
        '
        'FourthFieldCombo
        '
        Me.FourthFieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FourthFieldCombo.FormattingEnabled = True
        Me.FourthFieldCombo.Location = New System.Drawing.Point(138, 115)
        Me.FourthFieldCombo.Name = "FourthFieldCombo"
        Me.FourthFieldCombo.Size = New System.Drawing.Size(129, 21)
        Me.FourthFieldCombo.TabIndex = 10
        Me.FourthFieldCombo.Visible = False
        '
        'ThirdFieldCombo
        '
        Me.ThirdFieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ThirdFieldCombo.FormattingEnabled = True
        Me.ThirdFieldCombo.Location = New System.Drawing.Point(138, 90)
        Me.ThirdFieldCombo.Name = "ThirdFieldCombo"
        Me.ThirdFieldCombo.Size = New System.Drawing.Size(129, 21)
        Me.ThirdFieldCombo.TabIndex = 9
        Me.ThirdFieldCombo.Visible = False
        '
        'SecondFieldCombo
        '
        Me.SecondFieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondFieldCombo.FormattingEnabled = True
        Me.SecondFieldCombo.Location = New System.Drawing.Point(138, 65)
        Me.SecondFieldCombo.Name = "SecondFieldCombo"
        Me.SecondFieldCombo.Size = New System.Drawing.Size(129, 21)
        Me.SecondFieldCombo.TabIndex = 8
        Me.SecondFieldCombo.Visible = False
        '
        'FourthFieldLabel
        '
        Me.FourthFieldLabel.AutoSize = True
        Me.FourthFieldLabel.Location = New System.Drawing.Point(7, 118)
        Me.FourthFieldLabel.Name = "FourthFieldLabel"
        Me.FourthFieldLabel.Size = New System.Drawing.Size(39, 13)
        Me.FourthFieldLabel.TabIndex = 7
        Me.FourthFieldLabel.Text = "Street"
        Me.FourthFieldLabel.Visible = False
        '
        'ThirdFieldLabel
        '
        Me.ThirdFieldLabel.AutoSize = True
        Me.ThirdFieldLabel.Location = New System.Drawing.Point(7, 93)
        Me.ThirdFieldLabel.Name = "ThirdFieldLabel"
        Me.ThirdFieldLabel.Size = New System.Drawing.Size(39, 13)
        Me.ThirdFieldLabel.TabIndex = 6
        Me.ThirdFieldLabel.Text = "Zone"
        Me.ThirdFieldLabel.Visible = False
        '
        'SecondFieldLabel
        '
        Me.SecondFieldLabel.AutoSize = True
        Me.SecondFieldLabel.Location = New System.Drawing.Point(7, 68)
        Me.SecondFieldLabel.Name = "SecondFieldLabel"
        Me.SecondFieldLabel.Size = New System.Drawing.Size(39, 13)
        Me.SecondFieldLabel.TabIndex = 5
        Me.SecondFieldLabel.Text = "State"
        Me.SecondFieldLabel.Visible = False
        '
        'FirstFieldCombo
        '
        Me.FirstFieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FirstFieldCombo.FormattingEnabled = True
        Me.FirstFieldCombo.Location = New System.Drawing.Point(138, 40)
        Me.FirstFieldCombo.Name = "FirstFieldCombo"
        Me.FirstFieldCombo.Size = New System.Drawing.Size(129, 21)
        Me.FirstFieldCombo.TabIndex = 4
        Me.FirstFieldCombo.Visible = False
        '
        'FirstFieldLabel
        '
        Me.FirstFieldLabel.AutoSize = True
        Me.FirstFieldLabel.Location = New System.Drawing.Point(7, 43)
        Me.FirstFieldLabel.Name = "FirstFieldLabel"
        Me.FirstFieldLabel.Size = New System.Drawing.Size(39, 13)
        Me.FirstFieldLabel.TabIndex = 3
        Me.FirstFieldLabel.Text = "Address"
        Me.FirstFieldLabel.Visible = False
        '
        'OptionTypeThree
        '
        Me.OptionTypeThree.AutoSize = True
        Me.OptionTypeThree.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionTypeThree.Location = New System.Drawing.Point(172, 17)
        Me.OptionTypeThree.Name = "OptionTypeThree"
        Me.OptionTypeThree.Size = New System.Drawing.Size(97, 17)
        Me.OptionTypeThree.TabIndex = 2
        Me.OptionTypeThree.Text = "One single field"
        Me.OptionTypeThree.UseVisualStyleBackColor = True
        '
        'OptionTypeTwo
        '
        Me.OptionTypeTwo.AutoSize = True
        Me.OptionTypeTwo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionTypeTwo.Location = New System.Drawing.Point(60, 17)
        Me.OptionTypeTwo.Name = "OptionTypeTwo"
        Me.OptionTypeTwo.Size = New System.Drawing.Size(112, 17)
        Me.OptionTypeTwo.TabIndex = 1
        Me.OptionTypeTwo.Text = "Detailled address"
        Me.OptionTypeTwo.UseVisualStyleBackColor = True
        '
        'OptionTypeOne
        '
        Me.OptionTypeOne.AutoSize = True
        Me.OptionTypeOne.Checked = True
        Me.OptionTypeOne.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionTypeOne.Location = New System.Drawing.Point(4, 17)
        Me.OptionTypeOne.Name = "OptionTypeOne"
        Me.OptionTypeOne.Size = New System.Drawing.Size(54, 17)
        Me.OptionTypeOne.TabIndex = 0
        Me.OptionTypeOne.TabStop = True
        Me.OptionTypeOne.Text = "None"
        Me.OptionTypeOne.UseVisualStyleBackColor = True
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(212, 33)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 32
        Me.UnitsLabel.Text = "Miles"
        '
        'ToleranceBox
        '
        Me.ToleranceBox.BackColor = System.Drawing.SystemColors.Window
        Me.ToleranceBox.Location = New System.Drawing.Point(16, 30)
        Me.ToleranceBox.Name = "ToleranceBox"
        Me.ToleranceBox.Size = New System.Drawing.Size(190, 20)
        Me.ToleranceBox.TabIndex = 25
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(13, 12)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(217, 17)
        Me.labS3.TabIndex = 22
        Me.labS3.Text = "Search Tolerance ("
        '
        'FieldsPage
        '
        Me.FieldsPage.BackEnabled = True
        Me.FieldsPage.Controls.Add(Me.FieldsGroup)
        Me.FieldsPage.FinishEnabled = False
        Me.FieldsPage.HelpText = "Read before using this tool"
        Me.FieldsPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldsPage.Name = "FieldsPage"
        Me.FieldsPage.NextEnabled = False
        Me.FieldsPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldsPage.TabIndex = 24
        Me.FieldsPage.TabStop = False
        '
        'FieldsGroup
        '
        Me.FieldsGroup.Controls.Add(Me.RestFieldsList)
        Me.FieldsGroup.Location = New System.Drawing.Point(7, 20)
        Me.FieldsGroup.Name = "FieldsGroup"
        Me.FieldsGroup.Size = New System.Drawing.Size(272, 174)
        Me.FieldsGroup.TabIndex = 0
        Me.FieldsGroup.TabStop = False
        Me.FieldsGroup.Text = "Find selected fields in ""Address Locator"""
        '
        'RestFieldsList
        '
        Me.RestFieldsList.FormattingEnabled = True
        Me.RestFieldsList.Location = New System.Drawing.Point(6, 20)
        Me.RestFieldsList.Name = "RestFieldsList"
        Me.RestFieldsList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.RestFieldsList.Size = New System.Drawing.Size(260, 147)
        Me.RestFieldsList.TabIndex = 0
        '
        'ReverseGeocodeWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ReverseGeocodeWizard"
        Me.Text = "Convert list of addresses into a point feature class"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.FieldsPage.ResumeLayout(False)
        Me.FieldsGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents ToleranceBox As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OptionTypeThree As System.Windows.Forms.RadioButton
    Friend WithEvents OptionTypeTwo As System.Windows.Forms.RadioButton
    Friend WithEvents OptionTypeOne As System.Windows.Forms.RadioButton
    Friend WithEvents FirstFieldLabel As System.Windows.Forms.Label
    Friend WithEvents FourthFieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ThirdFieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SecondFieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FourthFieldLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdFieldLabel As System.Windows.Forms.Label
    Friend WithEvents SecondFieldLabel As System.Windows.Forms.Label
    Friend WithEvents FirstFieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FieldsPage As NorlaTro.WizardPage
    Friend WithEvents FieldsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RestFieldsList As System.Windows.Forms.ListBox
End Class
End Namespace
