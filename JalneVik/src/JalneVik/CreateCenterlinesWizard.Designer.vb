Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateCenterlinesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateCenterlinesWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.SmoothCheckBox = New System.Windows.Forms.CheckBox
        Me.ModeGroupBox = New System.Windows.Forms.GroupBox
        Me.OutRadioButton = New System.Windows.Forms.RadioButton
        Me.InRadioButton = New System.Windows.Forms.RadioButton
        Me.Units2Label = New System.Windows.Forms.Label
        Me.MinTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.MaxTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.WizardControl.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.ModeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.ResultPage)
        Me.WizardControl.Controls.Add(Me.OptionsPage)
        Me.WizardControl.HelpTitle = "Create Centerlines"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.ResultPage)
        Me.WizardControl.Pages.Add(Me.OptionsPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.cmbLay)
        Me.ResultPage.Controls.Add(Me.labS1)
        Me.ResultPage.Controls.Add(Me.labS0)
        Me.ResultPage.FinishEnabled = True
        Me.ResultPage.HelpText = App.ResourceLoader.GetString(211486)
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "WizardPage1"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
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
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "To feature class"
        Me.labS1.Visible = False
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
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select polygon layer to process"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.SmoothCheckBox)
        Me.OptionsPage.Controls.Add(Me.ModeGroupBox)
        Me.OptionsPage.Controls.Add(Me.Units2Label)
        Me.OptionsPage.Controls.Add(Me.MinTextBox)
        Me.OptionsPage.Controls.Add(Me.Label1)
        Me.OptionsPage.Controls.Add(Me.UnitsLabel)
        Me.OptionsPage.Controls.Add(Me.MaxTextBox)
        Me.OptionsPage.Controls.Add(Me.Label3)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = App.ResourceLoader.GetString(211486)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'SmoothCheckBox
        '
        Me.SmoothCheckBox.AutoSize = True
        Me.SmoothCheckBox.Location = New System.Drawing.Point(14, 168)
        Me.SmoothCheckBox.Name = "chkSmooth"
        Me.SmoothCheckBox.Size = New System.Drawing.Size(154, 17)
        Me.SmoothCheckBox.TabIndex = 33
        Me.SmoothCheckBox.Text = "Smooth polygon boundary"
        Me.SmoothCheckBox.UseVisualStyleBackColor = True
        '
        'ModeGroupBox
        '
        Me.ModeGroupBox.Controls.Add(Me.OutRadioButton)
        Me.ModeGroupBox.Controls.Add(Me.InRadioButton)
        Me.ModeGroupBox.Location = New System.Drawing.Point(6, 102)
        Me.ModeGroupBox.Name = "GroupBox1"
        Me.ModeGroupBox.Size = New System.Drawing.Size(273, 53)
        Me.ModeGroupBox.TabIndex = 32
        Me.ModeGroupBox.TabStop = False
        Me.ModeGroupBox.Text = "Centerline Labeling"
        '
        'OutRadioButton
        '
        Me.OutRadioButton.AutoSize = True
        Me.OutRadioButton.Location = New System.Drawing.Point(137, 23)
        Me.OutRadioButton.Name = "opOut"
        Me.OutRadioButton.Size = New System.Drawing.Size(132, 17)
        Me.OutRadioButton.TabIndex = 1
        Me.OutRadioButton.Text = "Side of area on outside"
        Me.OutRadioButton.UseVisualStyleBackColor = True
        '
        'InRadioButton
        '
        Me.InRadioButton.AutoSize = True
        Me.InRadioButton.Checked = True
        Me.InRadioButton.Location = New System.Drawing.Point(7, 23)
        Me.InRadioButton.Name = "opIn"
        Me.InRadioButton.Size = New System.Drawing.Size(124, 17)
        Me.InRadioButton.TabIndex = 0
        Me.InRadioButton.TabStop = True
        Me.InRadioButton.Text = "Side of area on inside"
        Me.InRadioButton.UseVisualStyleBackColor = True
        '
        'Units2Label
        '
        Me.Units2Label.AutoSize = True
        Me.Units2Label.Location = New System.Drawing.Point(174, 79)
        Me.Units2Label.Name = "labUnits"
        Me.Units2Label.Size = New System.Drawing.Size(52, 13)
        Me.Units2Label.TabIndex = 31
        Me.Units2Label.Text = "Units: N/A"
        '
        'MinTextBox
        '
        Me.MinTextBox.AcceptsReturn = True
        Me.MinTextBox.Location = New System.Drawing.Point(18, 76)
        Me.MinTextBox.Name = "txtMax"
        Me.MinTextBox.Size = New System.Drawing.Size(150, 20)
        Me.MinTextBox.TabIndex = 30
        Me.MinTextBox.Text = "25"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(217, 17)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Maximum Width of Area:"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(174, 34)
        Me.UnitsLabel.Name = "labUnits2"
        Me.UnitsLabel.Size = New System.Drawing.Size(52, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = "Units: N/A"
        '
        'MaxTextBox
        '
        Me.MaxTextBox.Location = New System.Drawing.Point(18, 31)
        Me.MaxTextBox.Name = "txtMin"
        Me.MaxTextBox.Size = New System.Drawing.Size(150, 20)
        Me.MaxTextBox.TabIndex = 27
        Me.MaxTextBox.Text = "25"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(217, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Minimum Width of Area:"
        '
        'CreateCenterlinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "CreateCenterlinesWizard"
        Me.Text = "Create Centerlines"
        Me.WizardControl.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.ModeGroupBox.ResumeLayout(False)
        Me.ModeGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents MaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Units2Label As System.Windows.Forms.Label
    Friend WithEvents MinTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ModeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SmoothCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OutRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents InRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
