Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocatePointsWizard
    Inherits System.Windows.Forms.Form

    'Form a_remplacé la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LocatePointsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.WizardPageOne = New NorlaTro.WizardPage
        Me.cmbIdField = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPageTwo = New NorlaTro.WizardPage
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.Option2RadioButton = New System.Windows.Forms.RadioButton
        Me.Option1RadioButton = New System.Windows.Forms.RadioButton
        Me.Option0RadioButton = New System.Windows.Forms.RadioButton
        Me.ToleranceGroup = New System.Windows.Forms.GroupBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.DistanceTextBox = New System.Windows.Forms.TextBox
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.WizardPageOne.SuspendLayout()
        Me.WizardPageTwo.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.ToleranceGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.WizardPageOne)
        Me.MainWizard.Controls.Add(Me.WizardPageTwo)
        Me.MainWizard.HelpTitle = "Locate Points Wizard"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.WizardPageOne)
        Me.MainWizard.Pages.Add(Me.WizardPageTwo)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'WizardPageOne
        '
        Me.WizardPageOne.BackEnabled = True
        Me.WizardPageOne.Controls.Add(Me.cmbIdField)
        Me.WizardPageOne.Controls.Add(Me.labS2)
        Me.WizardPageOne.Controls.Add(Me.cmdResultShape)
        Me.WizardPageOne.Controls.Add(Me.txtResult)
        Me.WizardPageOne.Controls.Add(Me.cmbLay)
        Me.WizardPageOne.Controls.Add(Me.labS1)
        Me.WizardPageOne.Controls.Add(Me.labS0)
        Me.WizardPageOne.FinishEnabled = False
        Me.WizardPageOne.HelpText = "Exit Cancel"
        Me.WizardPageOne.Location = New System.Drawing.Point(0, 50)
        Me.WizardPageOne.Name = "WizardPageOne"
        Me.WizardPageOne.NextEnabled = False
        Me.WizardPageOne.Size = New System.Drawing.Size(285, 200)
        Me.WizardPageOne.TabIndex = 21
        Me.WizardPageOne.TabStop = False
        '
        'cmbIdField
        '
        Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbIdField.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIdField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbIdField.Location = New System.Drawing.Point(15, 106)
        Me.cmbIdField.Name = "cmbIdField"
        Me.cmbIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbIdField.Size = New System.Drawing.Size(254, 22)
        Me.cmbIdField.TabIndex = 23
        Me.cmbIdField.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(6, 85)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(159, 18)
        Me.labS2.TabIndex = 22
        Me.labS2.Text = "Select the ID Field of the output Layer"
        Me.labS2.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 167)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 168)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 44)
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
        Me.labS1.Location = New System.Drawing.Point(6, 147)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(266, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Specify the output layer"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(6, 24)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(221, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Specify the layer where locate points"
        '
        'WizardPageTwo
        '
        Me.WizardPageTwo.BackEnabled = True
        Me.WizardPageTwo.Controls.Add(Me.OptionsGroup)
        Me.WizardPageTwo.Controls.Add(Me.ToleranceGroup)
        Me.WizardPageTwo.Controls.Add(Me.cmbLay1)
        Me.WizardPageTwo.Controls.Add(Me.Label1)
        Me.WizardPageTwo.FinishEnabled = True
        Me.WizardPageTwo.HelpText = "Exit Cancel"
        Me.WizardPageTwo.Location = New System.Drawing.Point(0, 50)
        Me.WizardPageTwo.Name = "WizardPageTwo"
        Me.WizardPageTwo.NextEnabled = False
        Me.WizardPageTwo.Size = New System.Drawing.Size(285, 200)
        Me.WizardPageTwo.TabIndex = 23
        Me.WizardPageTwo.TabStop = False
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.Option2RadioButton)
        Me.OptionsGroup.Controls.Add(Me.Option1RadioButton)
        Me.OptionsGroup.Controls.Add(Me.Option0RadioButton)
        Me.OptionsGroup.Location = New System.Drawing.Point(2, 109)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(277, 85)
        Me.OptionsGroup.TabIndex = 34
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Points Locator"
        '
        'Option2RadioButton
        '
        Me.Option2RadioButton.AutoSize = True
        Me.Option2RadioButton.Location = New System.Drawing.Point(37, 62)
        Me.Option2RadioButton.Name = "Option2RadioButton"
        Me.Option2RadioButton.Size = New System.Drawing.Size(78, 17)
        Me.Option2RadioButton.TabIndex = 27
        Me.Option2RadioButton.Text = "Mean Point"
        Me.Option2RadioButton.UseVisualStyleBackColor = True
        '
        'Option1RadioButton
        '
        Me.Option1RadioButton.AutoSize = True
        Me.Option1RadioButton.Location = New System.Drawing.Point(37, 42)
        Me.Option1RadioButton.Name = "Option1RadioButton"
        Me.Option1RadioButton.Size = New System.Drawing.Size(105, 17)
        Me.Option1RadioButton.TabIndex = 26
        Me.Option1RadioButton.Text = "Nearest Corners"
        Me.Option1RadioButton.UseVisualStyleBackColor = True
        '
        'Option0RadioButton
        '
        Me.Option0RadioButton.AutoSize = True
        Me.Option0RadioButton.Checked = True
        Me.Option0RadioButton.Location = New System.Drawing.Point(37, 19)
        Me.Option0RadioButton.Name = "Option0RadioButton"
        Me.Option0RadioButton.Size = New System.Drawing.Size(82, 17)
        Me.Option0RadioButton.TabIndex = 25
        Me.Option0RadioButton.TabStop = True
        Me.Option0RadioButton.Text = "Contained In"
        Me.Option0RadioButton.UseVisualStyleBackColor = True
        '
        'ToleranceGroup
        '
        Me.ToleranceGroup.Controls.Add(Me.UnitsLabel)
        Me.ToleranceGroup.Controls.Add(Me.DistanceTextBox)
        Me.ToleranceGroup.Location = New System.Drawing.Point(2, 54)
        Me.ToleranceGroup.Name = "ToleranceGroup"
        Me.ToleranceGroup.Size = New System.Drawing.Size(277, 49)
        Me.ToleranceGroup.TabIndex = 32
        Me.ToleranceGroup.TabStop = False
        Me.ToleranceGroup.Text = "To select from"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(163, 21)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 30
        Me.UnitsLabel.Text = "Units"
        '
        'DistanceTextBox
        '
        Me.DistanceTextBox.Location = New System.Drawing.Point(7, 18)
        Me.DistanceTextBox.Name = "DistanceTextBox"
        Me.DistanceTextBox.Size = New System.Drawing.Size(150, 20)
        Me.DistanceTextBox.TabIndex = 29
        '
        'cmbLay1
        '
        Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay1.Location = New System.Drawing.Point(9, 26)
        Me.cmbLay1.Name = "cmbLay1"
        Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay1.Size = New System.Drawing.Size(263, 22)
        Me.cmbLay1.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(7, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(110, 17)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Layer of points source"
        '
        'LocatePointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "LocatePointsWizard"
        Me.Text = "Locate Points Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.WizardPageOne.ResumeLayout(False)
        Me.WizardPageOne.PerformLayout()
        Me.WizardPageTwo.ResumeLayout(False)
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.ToleranceGroup.ResumeLayout(False)
        Me.ToleranceGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents WizardPageOne As NorlaTro.WizardPage
    Friend WithEvents WizardPageTwo As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToleranceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Option1RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Option0RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Option2RadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
