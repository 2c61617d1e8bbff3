Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SmoothPolygonsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SmoothPolygonsWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.SelectionPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.LayerComboBox = New System.Windows.Forms.ComboBox()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.LayerPromptLabel = New System.Windows.Forms.Label()
        Me.OptionsPage = New NorlaTro.WizardPage()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.GeneralizeTextBox = New System.Windows.Forms.TextBox()
        Me.DensifyTextBox = New System.Windows.Forms.TextBox()
        Me.GeneralizeLabel = New System.Windows.Forms.Label()
        Me.DensifyLabel = New System.Windows.Forms.Label()
        Me.GeneralizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.DensifyCheckBox = New System.Windows.Forms.CheckBox()
        Me.ParametersGroupBox = New System.Windows.Forms.GroupBox()
        Me.Parameter2ComboBox = New System.Windows.Forms.ComboBox()
        Me.Parameter1ComboBox = New System.Windows.Forms.ComboBox()
        Me.Parameter2Label = New System.Windows.Forms.Label()
        Me.Parameter1Label = New System.Windows.Forms.Label()
        Me.SmoothMethodGroup = New System.Windows.Forms.GroupBox()
        Me.OptionTopRadio = New System.Windows.Forms.RadioButton()
        Me.OptionBottomRadio = New System.Windows.Forms.RadioButton()
        Me.OptionBezierRadio = New System.Windows.Forms.RadioButton()
        Me.MainWizard.SuspendLayout()
        Me.SelectionPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.ParametersGroupBox.SuspendLayout()
        Me.SmoothMethodGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.SelectionPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = "Smooth Polygons Options"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.SelectionPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'SelectionPage
        '
        Me.SelectionPage.BackEnabled = True
        Me.SelectionPage.Controls.Add(Me.cmdResultShape)
        Me.SelectionPage.Controls.Add(Me.txtResult)
        Me.SelectionPage.Controls.Add(Me.LayerComboBox)
        Me.SelectionPage.Controls.Add(Me.ResultLabel)
        Me.SelectionPage.Controls.Add(Me.LayerPromptLabel)
        Me.SelectionPage.FinishEnabled = False
        Me.SelectionPage.HelpText = "Expand the signs and set options in the dialog boxes."
        Me.SelectionPage.Location = New System.Drawing.Point(0, 50)
        Me.SelectionPage.Name = "WizardPage1"
        Me.SelectionPage.NextEnabled = False
        Me.SelectionPage.Size = New System.Drawing.Size(285, 200)
        Me.SelectionPage.TabIndex = 21
        Me.SelectionPage.TabStop = False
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
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = "cmbLay"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 105)
        Me.ResultLabel.Name = "labS1"
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 16
        Me.ResultLabel.Text = "The Result shape"" label"
        Me.ResultLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerPromptLabel.Name = "labS0"
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(209, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = "Please, select a shape."
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.UnitsLabel)
        Me.OptionsPage.Controls.Add(Me.GeneralizeTextBox)
        Me.OptionsPage.Controls.Add(Me.DensifyTextBox)
        Me.OptionsPage.Controls.Add(Me.GeneralizeLabel)
        Me.OptionsPage.Controls.Add(Me.DensifyLabel)
        Me.OptionsPage.Controls.Add(Me.GeneralizeCheckBox)
        Me.OptionsPage.Controls.Add(Me.DensifyCheckBox)
        Me.OptionsPage.Controls.Add(Me.ParametersGroupBox)
        Me.OptionsPage.Controls.Add(Me.SmoothMethodGroup)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = "Expand the signs and set options in the dialog boxes."
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(234, 133)
        Me.UnitsLabel.Name = "labUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(38, 13)
        Me.UnitsLabel.TabIndex = 8
        Me.UnitsLabel.Text = App.ResourceLoader.GetString(287407)
        Me.UnitsLabel.Visible = False
        '
        'GeneralizeTextBox
        '
        Me.GeneralizeTextBox.Location = New System.Drawing.Point(241, 175)
        Me.GeneralizeTextBox.Name = "txtGeneralize"
        Me.GeneralizeTextBox.Size = New System.Drawing.Size(38, 20)
        Me.GeneralizeTextBox.TabIndex = 7
        Me.GeneralizeTextBox.Visible = False
        '
        'DensifyTextBox
        '
        Me.DensifyTextBox.Location = New System.Drawing.Point(241, 149)
        Me.DensifyTextBox.Name = "txtDensify"
        Me.DensifyTextBox.Size = New System.Drawing.Size(38, 20)
        Me.DensifyTextBox.TabIndex = 6
        Me.DensifyTextBox.Visible = False
        '
        'GeneralizeLabel
        '
        Me.GeneralizeLabel.AutoSize = True
        Me.GeneralizeLabel.Location = New System.Drawing.Point(179, 179)
        Me.GeneralizeLabel.Name = "labGeneralize"
        Me.GeneralizeLabel.Size = New System.Drawing.Size(58, 13)
        Me.GeneralizeLabel.TabIndex = 5
        Me.GeneralizeLabel.Text = "Tolerance:"
        Me.GeneralizeLabel.Visible = False
        '
        'DensifyLabel
        '
        Me.DensifyLabel.AutoSize = True
        Me.DensifyLabel.Location = New System.Drawing.Point(179, 153)
        Me.DensifyLabel.Name = "labDensify"
        Me.DensifyLabel.Size = New System.Drawing.Size(58, 13)
        Me.DensifyLabel.TabIndex = 4
        Me.DensifyLabel.Text = "Tolerance:"
        Me.DensifyLabel.Visible = False
        '
        'GeneralizeCheckBox
        '
        Me.GeneralizeCheckBox.AutoSize = True
        Me.GeneralizeCheckBox.Location = New System.Drawing.Point(15, 177)
        Me.GeneralizeCheckBox.Name = "chkGeneralize"
        Me.GeneralizeCheckBox.Size = New System.Drawing.Size(154, 17)
        Me.GeneralizeCheckBox.TabIndex = 3
        Me.GeneralizeCheckBox.Text = App.ResourceLoader.GetString(287564)
        Me.GeneralizeCheckBox.UseVisualStyleBackColor = True
        '
        'DensifyCheckBox
        '
        Me.DensifyCheckBox.AutoSize = True
        Me.DensifyCheckBox.Location = New System.Drawing.Point(15, 151)
        Me.DensifyCheckBox.Name = "chkDensify"
        Me.DensifyCheckBox.Size = New System.Drawing.Size(148, 17)
        Me.DensifyCheckBox.TabIndex = 2
        Me.DensifyCheckBox.Text = App.ResourceLoader.GetString(287640)
        Me.DensifyCheckBox.UseVisualStyleBackColor = True
        '
        'ParametersGroupBox
        '
        Me.ParametersGroupBox.Controls.Add(Me.Parameter2ComboBox)
        Me.ParametersGroupBox.Controls.Add(Me.Parameter1ComboBox)
        Me.ParametersGroupBox.Controls.Add(Me.Parameter2Label)
        Me.ParametersGroupBox.Controls.Add(Me.Parameter1Label)
        Me.ParametersGroupBox.Location = New System.Drawing.Point(9, 61)
        Me.ParametersGroupBox.Name = "GroupBox2"
        Me.ParametersGroupBox.Size = New System.Drawing.Size(270, 56)
        Me.ParametersGroupBox.TabIndex = 1
        Me.ParametersGroupBox.TabStop = False
        Me.ParametersGroupBox.Text = App.ResourceLoader.GetString(287691)
        '
        'Parameter2ComboBox
        '
        Me.Parameter2ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Parameter2ComboBox.FormattingEnabled = True
        Me.Parameter2ComboBox.Location = New System.Drawing.Point(212, 24)
        Me.Parameter2ComboBox.Name = "cmbPar1"
        Me.Parameter2ComboBox.Size = New System.Drawing.Size(51, 21)
        Me.Parameter2ComboBox.TabIndex = 3
        '
        'Parameter1ComboBox
        '
        Me.Parameter1ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Parameter1ComboBox.FormattingEnabled = True
        Me.Parameter1ComboBox.Location = New System.Drawing.Point(77, 24)
        Me.Parameter1ComboBox.Name = "cmbPar2"
        Me.Parameter1ComboBox.Size = New System.Drawing.Size(51, 21)
        Me.Parameter1ComboBox.TabIndex = 2
        '
        'Parameter2Label
        '
        Me.Parameter2Label.AutoSize = True
        Me.Parameter2Label.Location = New System.Drawing.Point(161, 27)
        Me.Parameter2Label.Name = "labPar1"
        Me.Parameter2Label.Size = New System.Drawing.Size(51, 13)
        Me.Parameter2Label.TabIndex = 1
        Me.Parameter2Label.Text = "Prune %:"
        '
        'Parameter1Label
        '
        Me.Parameter1Label.AutoSize = True
        Me.Parameter1Label.Location = New System.Drawing.Point(6, 27)
        Me.Parameter1Label.Name = "labPar2"
        Me.Parameter1Label.Size = New System.Drawing.Size(68, 13)
        Me.Parameter1Label.TabIndex = 0
        Me.Parameter1Label.Text = App.ResourceLoader.GetString(287803)
        '
        'SmoothMethodGroup
        '
        Me.SmoothMethodGroup.Controls.Add(Me.OptionTopRadio)
        Me.SmoothMethodGroup.Controls.Add(Me.OptionBottomRadio)
        Me.SmoothMethodGroup.Controls.Add(Me.OptionBezierRadio)
        Me.SmoothMethodGroup.Location = New System.Drawing.Point(9, 9)
        Me.SmoothMethodGroup.Name = "GroupBox1"
        Me.SmoothMethodGroup.Size = New System.Drawing.Size(270, 48)
        Me.SmoothMethodGroup.TabIndex = 0
        Me.SmoothMethodGroup.TabStop = False
        Me.SmoothMethodGroup.Text = App.ResourceLoader.GetString(287826)
        '
        'OptionTopRadio
        '
        Me.OptionTopRadio.AutoSize = True
        Me.OptionTopRadio.Location = New System.Drawing.Point(199, 19)
        Me.OptionTopRadio.Name = "opT"
        Me.OptionTopRadio.Size = New System.Drawing.Size(64, 17)
        Me.OptionTopRadio.TabIndex = 2
        Me.OptionTopRadio.Text = App.ResourceLoader.GetString(287860)
        Me.OptionTopRadio.UseVisualStyleBackColor = True
        '
        'OptionBottomRadio
        '
        Me.OptionBottomRadio.AutoSize = True
        Me.OptionBottomRadio.Checked = True
        Me.OptionBottomRadio.Location = New System.Drawing.Point(106, 19)
        Me.OptionBottomRadio.Name = "opB"
        Me.OptionBottomRadio.Size = New System.Drawing.Size(64, 17)
        Me.OptionBottomRadio.TabIndex = 1
        Me.OptionBottomRadio.TabStop = True
        Me.OptionBottomRadio.Text = "B-Spline"
        Me.OptionBottomRadio.UseVisualStyleBackColor = True
        '
        'OptionBezierRadio
        '
        Me.OptionBezierRadio.AutoSize = True
        Me.OptionBezierRadio.Location = New System.Drawing.Point(6, 19)
        Me.OptionBezierRadio.Name = "opBezier"
        Me.OptionBezierRadio.Size = New System.Drawing.Size(84, 17)
        Me.OptionBezierRadio.TabIndex = 0
        Me.OptionBezierRadio.Text = "Bezier curve"
        Me.OptionBezierRadio.UseVisualStyleBackColor = True
        '
        'SmoothPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SmoothPolygonsWizard"
        Me.Text = App.ResourceLoader.GetString(287984)
        Me.MainWizard.ResumeLayout(False)
        Me.SelectionPage.ResumeLayout(False)
        Me.SelectionPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.ParametersGroupBox.ResumeLayout(False)
        Me.ParametersGroupBox.PerformLayout()
        Me.SmoothMethodGroup.ResumeLayout(False)
        Me.SmoothMethodGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents SelectionPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Friend WithEvents SmoothMethodGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OptionTopRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OptionBottomRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OptionBezierRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ParametersGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Parameter1ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Parameter2Label As System.Windows.Forms.Label
    Friend WithEvents Parameter1Label As System.Windows.Forms.Label
    Friend WithEvents Parameter2ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DensifyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GeneralizeLabel As System.Windows.Forms.Label
    Friend WithEvents DensifyLabel As System.Windows.Forms.Label
    Friend WithEvents GeneralizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DensifyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents GeneralizeTextBox As System.Windows.Forms.TextBox


End Class
End Namespace
