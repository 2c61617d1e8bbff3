Imports System.ComponentModel

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SmoothPolylinesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SmoothPolylinesWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.NetworkCheck = New System.Windows.Forms.CheckBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.ParametersPage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.GeneralizeTextBox = New System.Windows.Forms.TextBox
        Me.DensifyTextBox = New System.Windows.Forms.TextBox
        Me.GeneralizeLabel = New System.Windows.Forms.Label
        Me.DensifyLabel = New System.Windows.Forms.Label
        Me.GeneralizeCheck = New System.Windows.Forms.CheckBox
        Me.DensifyCheck = New System.Windows.Forms.CheckBox
        Me.ParameterGroup = New System.Windows.Forms.GroupBox
        Me.Parameter2Combo = New System.Windows.Forms.ComboBox
        Me.Parameter1Combo = New System.Windows.Forms.ComboBox
        Me.Parameter2Label = New System.Windows.Forms.Label
        Me.Parameter1Label = New System.Windows.Forms.Label
        Me.MethodGroup = New System.Windows.Forms.GroupBox
        Me.OptionTop = New System.Windows.Forms.RadioButton
        Me.OptionBottom = New System.Windows.Forms.RadioButton
        Me.OptionBezier = New System.Windows.Forms.RadioButton
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.ParametersPage.SuspendLayout()
        Me.ParameterGroup.SuspendLayout()
        Me.MethodGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.ParametersPage)
        Me.MainWizard.HelpTitle = App.ResourceLoader.ane(295948)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = App.ResourceLoader.ane(202133)
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.ParametersPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.NetworkCheck)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = App.ResourceLoader.ane(295981)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = App.ResourceLoader.ane(202320)
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'NetworkCheck
        '
        Me.NetworkCheck.Location = New System.Drawing.Point(15, 135)
        Me.NetworkCheck.Name = App.ResourceLoader.ane(296153)
        Me.NetworkCheck.Size = New System.Drawing.Size(195, 33)
        Me.NetworkCheck.TabIndex = 20
        Me.NetworkCheck.Text = App.ResourceLoader.ane(296174)
        Me.NetworkCheck.UseVisualStyleBackColor = True
        Me.NetworkCheck.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.ane(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 99)
        Me.cmdResultShape.Name = App.ResourceLoader.ane(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 100)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = App.ResourceLoader.ane(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 45)
        Me.cmbLay.Name = App.ResourceLoader.ane(202699)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 80)
        Me.labS1.Name = App.ResourceLoader.ane(202639)
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = App.ResourceLoader.ane(204739)
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = App.ResourceLoader.ane(202712)
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = App.ResourceLoader.ane(221012)
        '
        'ParametersPage
        '
        Me.ParametersPage.BackEnabled = True
        Me.ParametersPage.Controls.Add(Me.UnitsLabel)
        Me.ParametersPage.Controls.Add(Me.GeneralizeTextBox)
        Me.ParametersPage.Controls.Add(Me.DensifyTextBox)
        Me.ParametersPage.Controls.Add(Me.GeneralizeLabel)
        Me.ParametersPage.Controls.Add(Me.DensifyLabel)
        Me.ParametersPage.Controls.Add(Me.GeneralizeCheck)
        Me.ParametersPage.Controls.Add(Me.DensifyCheck)
        Me.ParametersPage.Controls.Add(Me.ParameterGroup)
        Me.ParametersPage.Controls.Add(Me.MethodGroup)
        Me.ParametersPage.FinishEnabled = True
        Me.ParametersPage.HelpText = App.ResourceLoader.ane(295981)
        Me.ParametersPage.Location = New System.Drawing.Point(0, 50)
        Me.ParametersPage.Name = App.ResourceLoader.ane(202774)
        Me.ParametersPage.NextEnabled = False
        Me.ParametersPage.Size = New System.Drawing.Size(285, 200)
        Me.ParametersPage.TabIndex = 23
        Me.ParametersPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(234, 133)
        Me.UnitsLabel.Name = App.ResourceLoader.ane(204935)
        Me.UnitsLabel.Size = New System.Drawing.Size(38, 13)
        Me.UnitsLabel.TabIndex = 8
        Me.UnitsLabel.Text = App.ResourceLoader.ane(287407)
        Me.UnitsLabel.Visible = False
        '
        'GeneralizeTextBox
        '
        Me.GeneralizeTextBox.Location = New System.Drawing.Point(241, 175)
        Me.GeneralizeTextBox.Name = App.ResourceLoader.ane(287420)
        Me.GeneralizeTextBox.Size = New System.Drawing.Size(38, 20)
        Me.GeneralizeTextBox.TabIndex = 7
        Me.GeneralizeTextBox.Visible = False
        '
        'DensifyTextBox
        '
        Me.DensifyTextBox.Location = New System.Drawing.Point(241, 149)
        Me.DensifyTextBox.Name = App.ResourceLoader.ane(287447)
        Me.DensifyTextBox.Size = New System.Drawing.Size(38, 20)
        Me.DensifyTextBox.TabIndex = 6
        Me.DensifyTextBox.Visible = False
        '
        'GeneralizeLabel
        '
        Me.GeneralizeLabel.AutoSize = True
        Me.GeneralizeLabel.Location = New System.Drawing.Point(179, 179)
        Me.GeneralizeLabel.Name = App.ResourceLoader.ane(287468)
        Me.GeneralizeLabel.Size = New System.Drawing.Size(58, 13)
        Me.GeneralizeLabel.TabIndex = 5
        Me.GeneralizeLabel.Text = App.ResourceLoader.ane(287495)
        Me.GeneralizeLabel.Visible = False
        '
        'DensifyLabel
        '
        Me.DensifyLabel.AutoSize = True
        Me.DensifyLabel.Location = New System.Drawing.Point(179, 153)
        Me.DensifyLabel.Name = App.ResourceLoader.ane(287516)
        Me.DensifyLabel.Size = New System.Drawing.Size(58, 13)
        Me.DensifyLabel.TabIndex = 4
        Me.DensifyLabel.Text = App.ResourceLoader.ane(287495)
        Me.DensifyLabel.Visible = False
        '
        'GeneralizeCheck
        '
        Me.GeneralizeCheck.AutoSize = True
        Me.GeneralizeCheck.Location = New System.Drawing.Point(15, 177)
        Me.GeneralizeCheck.Name = App.ResourceLoader.ane(287537)
        Me.GeneralizeCheck.Size = New System.Drawing.Size(154, 17)
        Me.GeneralizeCheck.TabIndex = 3
        Me.GeneralizeCheck.Text = App.ResourceLoader.ane(287564)
        Me.GeneralizeCheck.UseVisualStyleBackColor = True
        '
        'DensifyCheck
        '
        Me.DensifyCheck.AutoSize = True
        Me.DensifyCheck.Location = New System.Drawing.Point(15, 151)
        Me.DensifyCheck.Name = App.ResourceLoader.ane(287619)
        Me.DensifyCheck.Size = New System.Drawing.Size(148, 17)
        Me.DensifyCheck.TabIndex = 2
        Me.DensifyCheck.Text = App.ResourceLoader.ane(287640)
        Me.DensifyCheck.UseVisualStyleBackColor = True
        '
        'ParameterGroup
        '
        Me.ParameterGroup.Controls.Add(Me.Parameter2Combo)
        Me.ParameterGroup.Controls.Add(Me.Parameter1Combo)
        Me.ParameterGroup.Controls.Add(Me.Parameter2Label)
        Me.ParameterGroup.Controls.Add(Me.Parameter1Label)
        Me.ParameterGroup.Location = New System.Drawing.Point(9, 61)
        Me.ParameterGroup.Name = App.ResourceLoader.ane(134535)
        Me.ParameterGroup.Size = New System.Drawing.Size(270, 56)
        Me.ParameterGroup.TabIndex = 1
        Me.ParameterGroup.TabStop = False
        Me.ParameterGroup.Text = App.ResourceLoader.ane(287691)
        '
        'Parameter2Combo
        '
        Me.Parameter2Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Parameter2Combo.FormattingEnabled = True
        Me.Parameter2Combo.Location = New System.Drawing.Point(212, 24)
        Me.Parameter2Combo.Name = App.ResourceLoader.ane(287726)
        Me.Parameter2Combo.Size = New System.Drawing.Size(51, 21)
        Me.Parameter2Combo.TabIndex = 3
        '
        'Parameter1Combo
        '
        Me.Parameter1Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Parameter1Combo.FormattingEnabled = True
        Me.Parameter1Combo.Location = New System.Drawing.Point(77, 24)
        Me.Parameter1Combo.Name = App.ResourceLoader.ane(287741)
        Me.Parameter1Combo.Size = New System.Drawing.Size(51, 21)
        Me.Parameter1Combo.TabIndex = 2
        '
        'Parameter2Label
        '
        Me.Parameter2Label.AutoSize = True
        Me.Parameter2Label.Location = New System.Drawing.Point(161, 27)
        Me.Parameter2Label.Name = App.ResourceLoader.ane(287756)
        Me.Parameter2Label.Size = New System.Drawing.Size(51, 13)
        Me.Parameter2Label.TabIndex = 1
        Me.Parameter2Label.Text = App.ResourceLoader.ane(287771)
        '
        'Parameter1Label
        '
        Me.Parameter1Label.AutoSize = True
        Me.Parameter1Label.Location = New System.Drawing.Point(6, 27)
        Me.Parameter1Label.Name = App.ResourceLoader.ane(287788)
        Me.Parameter1Label.Size = New System.Drawing.Size(68, 13)
        Me.Parameter1Label.TabIndex = 0
        Me.Parameter1Label.Text = App.ResourceLoader.ane(287803)
        '
        'MethodGroup
        '
        Me.MethodGroup.Controls.Add(Me.OptionTop)
        Me.MethodGroup.Controls.Add(Me.OptionBottom)
        Me.MethodGroup.Controls.Add(Me.OptionBezier)
        Me.MethodGroup.Location = New System.Drawing.Point(9, 9)
        Me.MethodGroup.Name = App.ResourceLoader.ane(134238)
        Me.MethodGroup.Size = New System.Drawing.Size(270, 48)
        Me.MethodGroup.TabIndex = 0
        Me.MethodGroup.TabStop = False
        Me.MethodGroup.Text = App.ResourceLoader.ane(287826)
        '
        'OptionTop
        '
        Me.OptionTop.AutoSize = True
        Me.OptionTop.Location = New System.Drawing.Point(199, 19)
        Me.OptionTop.Name = App.ResourceLoader.ane(287853)
        Me.OptionTop.Size = New System.Drawing.Size(64, 17)
        Me.OptionTop.TabIndex = 2
        Me.OptionTop.Text = App.ResourceLoader.ane(287860)
        Me.OptionTop.UseVisualStyleBackColor = True
        '
        'OptionBottom
        '
        Me.OptionBottom.AutoSize = True
        Me.OptionBottom.Checked = True
        Me.OptionBottom.Location = New System.Drawing.Point(106, 19)
        Me.OptionBottom.Name = App.ResourceLoader.ane(287877)
        Me.OptionBottom.Size = New System.Drawing.Size(64, 17)
        Me.OptionBottom.TabIndex = 1
        Me.OptionBottom.TabStop = True
        Me.OptionBottom.Text = App.ResourceLoader.ane(287884)
        Me.OptionBottom.UseVisualStyleBackColor = True
        '
        'OptionBezier
        '
        Me.OptionBezier.AutoSize = True
        Me.OptionBezier.Location = New System.Drawing.Point(6, 19)
        Me.OptionBezier.Name = App.ResourceLoader.ane(287901)
        Me.OptionBezier.Size = New System.Drawing.Size(84, 17)
        Me.OptionBezier.TabIndex = 0
        Me.OptionBezier.Text = App.ResourceLoader.ane(287918)
        Me.OptionBezier.UseVisualStyleBackColor = True
        '
        'SmoothPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = App.ResourceLoader.ane(296285)
        Me.Text = App.ResourceLoader.ane(296328)
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.ParametersPage.ResumeLayout(False)
        Me.ParametersPage.PerformLayout()
        Me.ParameterGroup.ResumeLayout(False)
        Me.ParameterGroup.PerformLayout()
        Me.MethodGroup.ResumeLayout(False)
        Me.MethodGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents ParametersPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents MethodGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OptionTop As System.Windows.Forms.RadioButton
    Friend WithEvents OptionBottom As System.Windows.Forms.RadioButton
    Friend WithEvents OptionBezier As System.Windows.Forms.RadioButton
    Friend WithEvents ParameterGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Parameter1Combo As System.Windows.Forms.ComboBox
    Friend WithEvents Parameter2Label As System.Windows.Forms.Label
    Friend WithEvents Parameter1Label As System.Windows.Forms.Label
    Friend WithEvents Parameter2Combo As System.Windows.Forms.ComboBox
    Friend WithEvents DensifyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GeneralizeLabel As System.Windows.Forms.Label
    Friend WithEvents DensifyLabel As System.Windows.Forms.Label
    Friend WithEvents GeneralizeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DensifyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents GeneralizeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NetworkCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
