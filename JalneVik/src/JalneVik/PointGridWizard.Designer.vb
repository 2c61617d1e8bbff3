Option Strict Off
Option Explicit On
Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class PointGridWizard
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents IntroPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents FinalPage As NorlaTro.WizardPage
    Friend WithEvents WidthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TriangleOption As System.Windows.Forms.RadioButton
    Friend WithEvents RectangleOption As System.Windows.Forms.RadioButton
    Friend WithEvents SquareOption As System.Windows.Forms.RadioButton
    Public WithEvents labS3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ChangeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents YMinLabel As System.Windows.Forms.Label
    Friend WithEvents XMaxLabel As System.Windows.Forms.Label
    Friend WithEvents XMinLabel As System.Windows.Forms.Label
    Friend WithEvents YMaxLabel As System.Windows.Forms.Label
    Friend WithEvents YMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CellYTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CellXTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CellYLabel As System.Windows.Forms.Label
    Friend WithEvents CellXLabel As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents C1Label As System.Windows.Forms.Label
    Friend WithEvents CellYButton As System.Windows.Forms.Button
    Friend WithEvents CellXButton As System.Windows.Forms.Button
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents OutLabel As System.Windows.Forms.Label
    Friend WithEvents InLabel As System.Windows.Forms.Label
    Friend WithEvents C2Label As System.Windows.Forms.Label
    Friend WithEvents OutUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents OutputOption As System.Windows.Forms.RadioButton
    Friend WithEvents InputOption As System.Windows.Forms.RadioButton
    Friend WithEvents OutputCsButton As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointGridWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.IntroPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.OptionsPage = New NorlaTro.WizardPage()
        Me.TriangleOption = New System.Windows.Forms.RadioButton()
        Me.RectangleOption = New System.Windows.Forms.RadioButton()
        Me.SquareOption = New System.Windows.Forms.RadioButton()
        Me.labS3 = New System.Windows.Forms.Label()
        Me.WidthGroup = New System.Windows.Forms.GroupBox()
        Me.OutUnitsLabel = New System.Windows.Forms.Label()
        Me.OutputOption = New System.Windows.Forms.RadioButton()
        Me.InputOption = New System.Windows.Forms.RadioButton()
        Me.OutputCsButton = New System.Windows.Forms.Button()
        Me.OutLabel = New System.Windows.Forms.Label()
        Me.InLabel = New System.Windows.Forms.Label()
        Me.C2Label = New System.Windows.Forms.Label()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.FinalPage = New NorlaTro.WizardPage()
        Me.C1Label = New System.Windows.Forms.Label()
        Me.CellYButton = New System.Windows.Forms.Button()
        Me.CellXButton = New System.Windows.Forms.Button()
        Me.CellYTextBox = New System.Windows.Forms.TextBox()
        Me.CellXTextBox = New System.Windows.Forms.TextBox()
        Me.CellYLabel = New System.Windows.Forms.Label()
        Me.CellXLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.YMaxTextBox = New System.Windows.Forms.TextBox()
        Me.YMinTextBox = New System.Windows.Forms.TextBox()
        Me.XMaxTextBox = New System.Windows.Forms.TextBox()
        Me.XMinTextBox = New System.Windows.Forms.TextBox()
        Me.YMaxLabel = New System.Windows.Forms.Label()
        Me.YMinLabel = New System.Windows.Forms.Label()
        Me.XMaxLabel = New System.Windows.Forms.Label()
        Me.XMinLabel = New System.Windows.Forms.Label()
        Me.ChangeCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.IntroPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.WidthGroup.SuspendLayout()
        Me.FinalPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.IntroPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.Controls.Add(Me.FinalPage)
        Me.MainWizard.HelpTitle = ResourceLoader.GetString(304096)
        Me.MainWizard.Location = New System.Drawing.Point(13, 15)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = ResourceLoader.GetString(202133)
        Me.MainWizard.Pages.Add(Me.IntroPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Pages.Add(Me.FinalPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'IntroPage
        '
        Me.IntroPage.BackEnabled = True
        Me.IntroPage.Controls.Add(Me.cmdResultShape)
        Me.IntroPage.Controls.Add(Me.txtResult)
        Me.IntroPage.Controls.Add(Me.cmbLay)
        Me.IntroPage.Controls.Add(Me.labS1)
        Me.IntroPage.Controls.Add(Me.labS0)
        Me.IntroPage.FinishEnabled = False
        Me.IntroPage.HelpText = ResourceLoader.GetString(301007)
        Me.IntroPage.Location = New System.Drawing.Point(0, 50)
        Me.IntroPage.Name = ResourceLoader.GetString(202320)
        Me.IntroPage.NextEnabled = False
        Me.IntroPage.Size = New System.Drawing.Size(285, 200)
        Me.IntroPage.TabIndex = 21
        Me.IntroPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(ResourceLoader.GetString(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
        Me.cmdResultShape.Name = ResourceLoader.GetString(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = ResourceLoader.GetString(137257)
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
        Me.cmbLay.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = ResourceLoader.GetString(202699)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = ResourceLoader.GetString(202639)
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = ResourceLoader.GetString(204739)
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = ResourceLoader.GetString(202712)
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(239, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = ResourceLoader.GetString(301260)
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.TriangleOption)
        Me.OptionsPage.Controls.Add(Me.RectangleOption)
        Me.OptionsPage.Controls.Add(Me.SquareOption)
        Me.OptionsPage.Controls.Add(Me.labS3)
        Me.OptionsPage.Controls.Add(Me.WidthGroup)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = ResourceLoader.GetString(301007)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = ResourceLoader.GetString(202774)
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'TriangleOption
        '
        Me.TriangleOption.AutoSize = True
        Me.TriangleOption.Location = New System.Drawing.Point(191, 164)
        Me.TriangleOption.Name = ResourceLoader.GetString(304117)
        Me.TriangleOption.Size = New System.Drawing.Size(63, 17)
        Me.TriangleOption.TabIndex = 27
        Me.TriangleOption.Text = ResourceLoader.GetString(60903)
        Me.TriangleOption.UseVisualStyleBackColor = True
        '
        'RectangleOption
        '
        Me.RectangleOption.AutoSize = True
        Me.RectangleOption.Location = New System.Drawing.Point(100, 164)
        Me.RectangleOption.Name = ResourceLoader.GetString(304138)
        Me.RectangleOption.Size = New System.Drawing.Size(74, 17)
        Me.RectangleOption.TabIndex = 26
        Me.RectangleOption.Text = ResourceLoader.GetString(55801)
        Me.RectangleOption.UseVisualStyleBackColor = True
        '
        'SquareOption
        '
        Me.SquareOption.AutoSize = True
        Me.SquareOption.Checked = True
        Me.SquareOption.Location = New System.Drawing.Point(18, 164)
        Me.SquareOption.Name = ResourceLoader.GetString(304161)
        Me.SquareOption.Size = New System.Drawing.Size(59, 17)
        Me.SquareOption.TabIndex = 25
        Me.SquareOption.TabStop = True
        Me.SquareOption.Text = ResourceLoader.GetString(60890)
        Me.SquareOption.UseVisualStyleBackColor = True
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 144)
        Me.labS3.Name = ResourceLoader.GetString(208061)
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(217, 17)
        Me.labS3.TabIndex = 24
        Me.labS3.Text = ResourceLoader.GetString(304178)
        '
        'WidthGroup
        '
        Me.WidthGroup.Controls.Add(Me.OutUnitsLabel)
        Me.WidthGroup.Controls.Add(Me.OutputOption)
        Me.WidthGroup.Controls.Add(Me.InputOption)
        Me.WidthGroup.Controls.Add(Me.OutputCsButton)
        Me.WidthGroup.Controls.Add(Me.OutLabel)
        Me.WidthGroup.Controls.Add(Me.InLabel)
        Me.WidthGroup.Controls.Add(Me.C2Label)
        Me.WidthGroup.Controls.Add(Me.YLabel)
        Me.WidthGroup.Location = New System.Drawing.Point(7, 10)
        Me.WidthGroup.Name = ResourceLoader.GetString(268279)
        Me.WidthGroup.Size = New System.Drawing.Size(272, 120)
        Me.WidthGroup.TabIndex = 23
        Me.WidthGroup.TabStop = False
        Me.WidthGroup.Text = ResourceLoader.GetString(301545)
        '
        'OutUnitsLabel
        '
        Me.OutUnitsLabel.AutoSize = True
        Me.OutUnitsLabel.Location = New System.Drawing.Point(8, 100)
        Me.OutUnitsLabel.Name = ResourceLoader.GetString(304217)
        Me.OutUnitsLabel.Size = New System.Drawing.Size(79, 13)
        Me.OutUnitsLabel.TabIndex = 7
        Me.OutUnitsLabel.Text = ResourceLoader.GetString(304240)
        Me.OutUnitsLabel.Visible = False
        '
        'OutputOption
        '
        Me.OutputOption.AutoSize = True
        Me.OutputOption.Location = New System.Drawing.Point(184, 98)
        Me.OutputOption.Name = ResourceLoader.GetString(304275)
        Me.OutputOption.Size = New System.Drawing.Size(57, 17)
        Me.OutputOption.TabIndex = 6
        Me.OutputOption.Text = ResourceLoader.GetString(304292)
        Me.OutputOption.UseVisualStyleBackColor = True
        Me.OutputOption.Visible = False
        '
        'InputOption
        '
        Me.InputOption.AutoSize = True
        Me.InputOption.Checked = True
        Me.InputOption.Location = New System.Drawing.Point(113, 98)
        Me.InputOption.Name = ResourceLoader.GetString(304305)
        Me.InputOption.Size = New System.Drawing.Size(49, 17)
        Me.InputOption.TabIndex = 5
        Me.InputOption.TabStop = True
        Me.InputOption.Text = ResourceLoader.GetString(160145)
        Me.InputOption.UseVisualStyleBackColor = True
        Me.InputOption.Visible = False
        '
        'OutputCsButton
        '
        Me.OutputCsButton.Location = New System.Drawing.Point(6, 70)
        Me.OutputCsButton.Name = ResourceLoader.GetString(301582)
        Me.OutputCsButton.Size = New System.Drawing.Size(260, 23)
        Me.OutputCsButton.TabIndex = 4
        Me.OutputCsButton.Text = ResourceLoader.GetString(301599)
        Me.OutputCsButton.UseVisualStyleBackColor = True
        '
        'OutLabel
        '
        Me.OutLabel.AutoSize = True
        Me.OutLabel.Location = New System.Drawing.Point(53, 45)
        Me.OutLabel.Name = ResourceLoader.GetString(301662)
        Me.OutLabel.Size = New System.Drawing.Size(33, 13)
        Me.OutLabel.TabIndex = 3
        Me.OutLabel.Text = ResourceLoader.GetString(130108)
        '
        'InLabel
        '
        Me.InLabel.AutoSize = True
        Me.InLabel.Location = New System.Drawing.Point(53, 20)
        Me.InLabel.Name = ResourceLoader.GetString(304320)
        Me.InLabel.Size = New System.Drawing.Size(33, 13)
        Me.InLabel.TabIndex = 2
        Me.InLabel.Text = ResourceLoader.GetString(130108)
        '
        'C2Label
        '
        Me.C2Label.AutoSize = True
        Me.C2Label.Location = New System.Drawing.Point(5, 45)
        Me.C2Label.Name = ResourceLoader.GetString(301675)
        Me.C2Label.Size = New System.Drawing.Size(42, 13)
        Me.C2Label.TabIndex = 1
        Me.C2Label.Text = ResourceLoader.GetString(301686)
        '
        'YLabel
        '
        Me.YLabel.AutoSize = True
        Me.YLabel.Location = New System.Drawing.Point(5, 20)
        Me.YLabel.Name = ResourceLoader.GetString(304331)
        Me.YLabel.Size = New System.Drawing.Size(34, 13)
        Me.YLabel.TabIndex = 0
        Me.YLabel.Text = ResourceLoader.GetString(304342)
        '
        'FinalPage
        '
        Me.FinalPage.BackEnabled = True
        Me.FinalPage.Controls.Add(Me.C1Label)
        Me.FinalPage.Controls.Add(Me.CellYButton)
        Me.FinalPage.Controls.Add(Me.CellXButton)
        Me.FinalPage.Controls.Add(Me.CellYTextBox)
        Me.FinalPage.Controls.Add(Me.CellXTextBox)
        Me.FinalPage.Controls.Add(Me.CellYLabel)
        Me.FinalPage.Controls.Add(Me.CellXLabel)
        Me.FinalPage.Controls.Add(Me.Label2)
        Me.FinalPage.Controls.Add(Me.YMaxTextBox)
        Me.FinalPage.Controls.Add(Me.YMinTextBox)
        Me.FinalPage.Controls.Add(Me.XMaxTextBox)
        Me.FinalPage.Controls.Add(Me.XMinTextBox)
        Me.FinalPage.Controls.Add(Me.YMaxLabel)
        Me.FinalPage.Controls.Add(Me.YMinLabel)
        Me.FinalPage.Controls.Add(Me.XMaxLabel)
        Me.FinalPage.Controls.Add(Me.XMinLabel)
        Me.FinalPage.Controls.Add(Me.ChangeCheckBox)
        Me.FinalPage.Controls.Add(Me.Label1)
        Me.FinalPage.Controls.Add(Me.UnitsLabel)
        Me.FinalPage.FinishEnabled = False
        Me.FinalPage.HelpText = ResourceLoader.GetString(301007)
        Me.FinalPage.Location = New System.Drawing.Point(0, 50)
        Me.FinalPage.Name = ResourceLoader.GetString(212366)
        Me.FinalPage.NextEnabled = False
        Me.FinalPage.Size = New System.Drawing.Size(285, 200)
        Me.FinalPage.TabIndex = 24
        Me.FinalPage.TabStop = False
        '
        'C1Label
        '
        Me.C1Label.AutoSize = True
        Me.C1Label.Location = New System.Drawing.Point(130, 115)
        Me.C1Label.Name = ResourceLoader.GetString(301824)
        Me.C1Label.Size = New System.Drawing.Size(33, 13)
        Me.C1Label.TabIndex = 50
        Me.C1Label.Text = ResourceLoader.GetString(130108)
        '
        'CellYButton
        '
        Me.CellYButton.Location = New System.Drawing.Point(193, 165)
        Me.CellYButton.Name = ResourceLoader.GetString(304355)
        Me.CellYButton.Size = New System.Drawing.Size(52, 23)
        Me.CellYButton.TabIndex = 49
        Me.CellYButton.Text = ResourceLoader.GetString(63329)
        Me.CellYButton.UseVisualStyleBackColor = True
        Me.CellYButton.Visible = False
        '
        'CellXButton
        '
        Me.CellXButton.Location = New System.Drawing.Point(193, 139)
        Me.CellXButton.Name = ResourceLoader.GetString(304364)
        Me.CellXButton.Size = New System.Drawing.Size(52, 23)
        Me.CellXButton.TabIndex = 48
        Me.CellXButton.Text = ResourceLoader.GetString(63329)
        Me.CellXButton.UseVisualStyleBackColor = True
        Me.CellXButton.Visible = False
        '
        'CellYTextBox
        '
        Me.CellYTextBox.Location = New System.Drawing.Point(87, 167)
        Me.CellYTextBox.Name = ResourceLoader.GetString(304373)
        Me.CellYTextBox.Size = New System.Drawing.Size(100, 20)
        Me.CellYTextBox.TabIndex = 47
        Me.CellYTextBox.Visible = False
        '
        'CellXTextBox
        '
        Me.CellXTextBox.Location = New System.Drawing.Point(87, 141)
        Me.CellXTextBox.Name = ResourceLoader.GetString(301849)
        Me.CellXTextBox.Size = New System.Drawing.Size(100, 20)
        Me.CellXTextBox.TabIndex = 46
        '
        'CellYLabel
        '
        Me.CellYLabel.AutoSize = True
        Me.CellYLabel.Location = New System.Drawing.Point(40, 170)
        Me.CellYLabel.Name = ResourceLoader.GetString(304382)
        Me.CellYLabel.Size = New System.Drawing.Size(14, 13)
        Me.CellYLabel.TabIndex = 45
        Me.CellYLabel.Text = ResourceLoader.GetString(99309)
        Me.CellYLabel.Visible = False
        '
        'CellXLabel
        '
        Me.CellXLabel.AutoSize = True
        Me.CellXLabel.Location = New System.Drawing.Point(40, 144)
        Me.CellXLabel.Name = ResourceLoader.GetString(304391)
        Me.CellXLabel.Size = New System.Drawing.Size(14, 13)
        Me.CellXLabel.TabIndex = 44
        Me.CellXLabel.Text = ResourceLoader.GetString(99306)
        Me.CellXLabel.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 115)
        Me.Label2.Name = ResourceLoader.GetString(136238)
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(109, 17)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = ResourceLoader.GetString(304400)
        '
        'YMaxTextBox
        '
        Me.YMaxTextBox.Enabled = False
        Me.YMaxTextBox.Location = New System.Drawing.Point(193, 83)
        Me.YMaxTextBox.Name = ResourceLoader.GetString(301349)
        Me.YMaxTextBox.Size = New System.Drawing.Size(85, 20)
        Me.YMaxTextBox.TabIndex = 42
        '
        'YMinTextBox
        '
        Me.YMinTextBox.Enabled = False
        Me.YMinTextBox.Location = New System.Drawing.Point(193, 57)
        Me.YMinTextBox.Name = ResourceLoader.GetString(301364)
        Me.YMinTextBox.Size = New System.Drawing.Size(85, 20)
        Me.YMinTextBox.TabIndex = 41
        '
        'XMaxTextBox
        '
        Me.XMaxTextBox.Enabled = False
        Me.XMaxTextBox.Location = New System.Drawing.Point(58, 83)
        Me.XMaxTextBox.Name = ResourceLoader.GetString(301379)
        Me.XMaxTextBox.Size = New System.Drawing.Size(85, 20)
        Me.XMaxTextBox.TabIndex = 40
        '
        'XMinTextBox
        '
        Me.XMinTextBox.Enabled = False
        Me.XMinTextBox.Location = New System.Drawing.Point(58, 57)
        Me.XMinTextBox.Name = ResourceLoader.GetString(301394)
        Me.XMinTextBox.Size = New System.Drawing.Size(85, 20)
        Me.XMinTextBox.TabIndex = 39
        '
        'YMaxLabel
        '
        Me.YMaxLabel.AutoSize = True
        Me.YMaxLabel.Location = New System.Drawing.Point(150, 86)
        Me.YMaxLabel.Name = ResourceLoader.GetString(301409)
        Me.YMaxLabel.Size = New System.Drawing.Size(40, 13)
        Me.YMaxLabel.TabIndex = 38
        Me.YMaxLabel.Text = ResourceLoader.GetString(301424)
        '
        'YMinLabel
        '
        Me.YMinLabel.AutoSize = True
        Me.YMinLabel.Location = New System.Drawing.Point(150, 60)
        Me.YMinLabel.Name = ResourceLoader.GetString(301435)
        Me.YMinLabel.Size = New System.Drawing.Size(37, 13)
        Me.YMinLabel.TabIndex = 37
        Me.YMinLabel.Text = ResourceLoader.GetString(301450)
        '
        'XMaxLabel
        '
        Me.XMaxLabel.AutoSize = True
        Me.XMaxLabel.Location = New System.Drawing.Point(15, 86)
        Me.XMaxLabel.Name = ResourceLoader.GetString(301461)
        Me.XMaxLabel.Size = New System.Drawing.Size(40, 13)
        Me.XMaxLabel.TabIndex = 36
        Me.XMaxLabel.Text = ResourceLoader.GetString(301476)
        '
        'XMinLabel
        '
        Me.XMinLabel.AutoSize = True
        Me.XMinLabel.Location = New System.Drawing.Point(15, 60)
        Me.XMinLabel.Name = ResourceLoader.GetString(301487)
        Me.XMinLabel.Size = New System.Drawing.Size(37, 13)
        Me.XMinLabel.TabIndex = 35
        Me.XMinLabel.Text = ResourceLoader.GetString(301502)
        '
        'ChangeCheckBox
        '
        Me.ChangeCheckBox.AutoSize = True
        Me.ChangeCheckBox.Location = New System.Drawing.Point(18, 35)
        Me.ChangeCheckBox.Name = ResourceLoader.GetString(301513)
        Me.ChangeCheckBox.Size = New System.Drawing.Size(63, 17)
        Me.ChangeCheckBox.TabIndex = 34
        Me.ChangeCheckBox.Text = ResourceLoader.GetString(301532)
        Me.ChangeCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 15)
        Me.Label1.Name = ResourceLoader.GetString(136266)
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(109, 17)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = ResourceLoader.GetString(304425)
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(130, 15)
        Me.UnitsLabel.Name = ResourceLoader.GetString(203077)
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 32
        Me.UnitsLabel.Text = ResourceLoader.GetString(130108)
        '
        'PointGridWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = ResourceLoader.GetString(304456)
        Me.Text = ResourceLoader.GetString(304487)
        Me.MainWizard.ResumeLayout(False)
        Me.IntroPage.ResumeLayout(False)
        Me.IntroPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.WidthGroup.ResumeLayout(False)
        Me.WidthGroup.PerformLayout()
        Me.FinalPage.ResumeLayout(False)
        Me.FinalPage.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
End Namespace
