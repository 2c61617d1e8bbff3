Imports App
Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointsToRectanglesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointsToRectanglesWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SizePage = New NorlaTro.WizardPage
        Me.HeightGroup = New System.Windows.Forms.GroupBox
        Me.HeightComboBox = New System.Windows.Forms.ComboBox
        Me.HeightCheckBox = New System.Windows.Forms.CheckBox
        Me.HeightTextBox = New System.Windows.Forms.TextBox
        Me.WidthGroup = New System.Windows.Forms.GroupBox
        Me.WidthComboBox = New System.Windows.Forms.ComboBox
        Me.WidthCheckBox = New System.Windows.Forms.CheckBox
        Me.WidthTextBox = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.AnglePage = New NorlaTro.WizardPage
        Me.LocationGroup = New System.Windows.Forms.GroupBox
        Me.LocationOption4 = New System.Windows.Forms.RadioButton
        Me.LocationOption3 = New System.Windows.Forms.RadioButton
        Me.LocationOption2 = New System.Windows.Forms.RadioButton
        Me.LocationOption0 = New System.Windows.Forms.RadioButton
        Me.LocationOption1 = New System.Windows.Forms.RadioButton
        Me.AngleGroup = New System.Windows.Forms.GroupBox
        Me.AngleComboBox = New System.Windows.Forms.ComboBox
        Me.AngleCheckBox = New System.Windows.Forms.CheckBox
        Me.AngleTextBox = New System.Windows.Forms.TextBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.SizePage.SuspendLayout()
        Me.HeightGroup.SuspendLayout()
        Me.WidthGroup.SuspendLayout()
        Me.AnglePage.SuspendLayout()
        Me.LocationGroup.SuspendLayout()
        Me.AngleGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.SizePage)
        Me.MainWizard.Controls.Add(Me.AnglePage)
        Me.MainWizard.HelpTitle = "Points To Rectangles"
        Me.MainWizard.Location = New System.Drawing.Point(13, 15)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.SizePage)
        Me.MainWizard.Pages.Add(Me.AnglePage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = True
        Me.LayerPage.HelpText = ResourceLoader.ane(51062)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "LayerPage"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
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
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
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
        Me.labS1.Text = "Select a point feature class."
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
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Feature &Class containing points"
        '
        'SizePage
        '
        Me.SizePage.BackEnabled = True
        Me.SizePage.Controls.Add(Me.UnitsLabel)
        Me.SizePage.Controls.Add(Me.HeightGroup)
        Me.SizePage.Controls.Add(Me.WidthGroup)
        Me.SizePage.Controls.Add(Me.labS2)
        Me.SizePage.FinishEnabled = True
        Me.SizePage.HelpText = ResourceLoader.ane(51062)
        Me.SizePage.Location = New System.Drawing.Point(0, 50)
        Me.SizePage.Name = "SizePage"
        Me.SizePage.NextEnabled = False
        Me.SizePage.Size = New System.Drawing.Size(285, 200)
        Me.SizePage.TabIndex = 23
        Me.SizePage.TabStop = False
        '
        'HeightGroup
        '
        Me.HeightGroup.Controls.Add(Me.HeightComboBox)
        Me.HeightGroup.Controls.Add(Me.HeightCheckBox)
        Me.HeightGroup.Controls.Add(Me.HeightTextBox)
        Me.HeightGroup.Location = New System.Drawing.Point(6, 121)
        Me.HeightGroup.Name = "HeightGroup"
        Me.HeightGroup.Size = New System.Drawing.Size(272, 60)
        Me.HeightGroup.TabIndex = 24
        Me.HeightGroup.TabStop = False
        Me.HeightGroup.Text = "Height"
        '
        'HeightComboBox
        '
        Me.HeightComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HeightComboBox.FormattingEnabled = True
        Me.HeightComboBox.Location = New System.Drawing.Point(172, 25)
        Me.HeightComboBox.Name = "HeightComboBox"
        Me.HeightComboBox.Size = New System.Drawing.Size(92, 21)
        Me.HeightComboBox.TabIndex = 2
        Me.HeightComboBox.Visible = False
        '
        'HeightCheckBox
        '
        Me.HeightCheckBox.AutoSize = True
        Me.HeightCheckBox.Location = New System.Drawing.Point(87, 27)
        Me.HeightCheckBox.Name = "HeightCheckBox"
        Me.HeightCheckBox.Size = New System.Drawing.Size(79, 17)
        Me.HeightCheckBox.TabIndex = 1
        Me.HeightCheckBox.Text = "Length in"
        Me.HeightCheckBox.UseVisualStyleBackColor = True
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Location = New System.Drawing.Point(7, 25)
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.Size = New System.Drawing.Size(77, 20)
        Me.HeightTextBox.TabIndex = 0
        Me.HeightTextBox.Text = "1"
        '
        'WidthGroup
        '
        Me.WidthGroup.Controls.Add(Me.WidthComboBox)
        Me.WidthGroup.Controls.Add(Me.WidthCheckBox)
        Me.WidthGroup.Controls.Add(Me.WidthTextBox)
        Me.WidthGroup.Location = New System.Drawing.Point(6, 54)
        Me.WidthGroup.Name = "WidthGroup"
        Me.WidthGroup.Size = New System.Drawing.Size(272, 60)
        Me.WidthGroup.TabIndex = 23
        Me.WidthGroup.TabStop = False
        Me.WidthGroup.Text = "Width"
        '
        'WidthComboBox
        '
        Me.WidthComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WidthComboBox.FormattingEnabled = True
        Me.WidthComboBox.Location = New System.Drawing.Point(172, 25)
        Me.WidthComboBox.Name = "WidthComboBox"
        Me.WidthComboBox.Size = New System.Drawing.Size(92, 21)
        Me.WidthComboBox.TabIndex = 2
        Me.WidthComboBox.Visible = False
        '
        'WidthCheckBox
        '
        Me.WidthCheckBox.AutoSize = True
        Me.WidthCheckBox.Location = New System.Drawing.Point(90, 27)
        Me.WidthCheckBox.Name = "WidthCheckBox"
        Me.WidthCheckBox.Size = New System.Drawing.Size(76, 17)
        Me.WidthCheckBox.TabIndex = 1
        Me.WidthCheckBox.Text = "Input from:"
        Me.WidthCheckBox.UseVisualStyleBackColor = True
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Location = New System.Drawing.Point(7, 25)
        Me.WidthTextBox.Name = "WidthTextBox"
        Me.WidthTextBox.Size = New System.Drawing.Size(77, 20)
        Me.WidthTextBox.TabIndex = 0
        Me.WidthTextBox.Text = "1"
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 25)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(94, 13)
        Me.labS2.TabIndex = 22
        Me.labS2.Text = "Control  Parameters:"
        '
        'AnglePage
        '
        Me.AnglePage.BackEnabled = True
        Me.AnglePage.Controls.Add(Me.LocationGroup)
        Me.AnglePage.Controls.Add(Me.AngleGroup)
        Me.AnglePage.FinishEnabled = False
        Me.AnglePage.HelpText = ResourceLoader.ane(210676)
        Me.AnglePage.Location = New System.Drawing.Point(0, 50)
        Me.AnglePage.Name = "AnglePage"
        Me.AnglePage.NextEnabled = False
        Me.AnglePage.Size = New System.Drawing.Size(285, 200)
        Me.AnglePage.TabIndex = 24
        Me.AnglePage.TabStop = False
        '
        'LocationGroup
        '
        Me.LocationGroup.Controls.Add(Me.LocationOption4)
        Me.LocationGroup.Controls.Add(Me.LocationOption3)
        Me.LocationGroup.Controls.Add(Me.LocationOption2)
        Me.LocationGroup.Controls.Add(Me.LocationOption0)
        Me.LocationGroup.Controls.Add(Me.LocationOption1)
        Me.LocationGroup.Location = New System.Drawing.Point(7, 65)
        Me.LocationGroup.Name = "LocationGroup"
        Me.LocationGroup.Size = New System.Drawing.Size(272, 129)
        Me.LocationGroup.TabIndex = 1
        Me.LocationGroup.TabStop = False
        Me.LocationGroup.Text = "Location"
        '
        'LocationOption4
        '
        Me.LocationOption4.AutoSize = True
        Me.LocationOption4.Checked = True
        Me.LocationOption4.Location = New System.Drawing.Point(106, 58)
        Me.LocationOption4.Name = "LocationOption4"
        Me.LocationOption4.Size = New System.Drawing.Size(56, 17)
        Me.LocationOption4.TabIndex = 4
        Me.LocationOption4.TabStop = True
        Me.LocationOption4.Text = "Center"
        Me.LocationOption4.UseVisualStyleBackColor = True
        '
        'LocationOption3
        '
        Me.LocationOption3.AutoSize = True
        Me.LocationOption3.Location = New System.Drawing.Point(225, 95)
        Me.LocationOption3.Name = "LocationOption3"
        Me.LocationOption3.Size = New System.Drawing.Size(39, 17)
        Me.LocationOption3.TabIndex = 3
        Me.LocationOption3.Text = "LR"
        Me.LocationOption3.UseVisualStyleBackColor = True
        '
        'LocationOption2
        '
        Me.LocationOption2.AutoSize = True
        Me.LocationOption2.Location = New System.Drawing.Point(225, 20)
        Me.LocationOption2.Name = "LocationOption2"
        Me.LocationOption2.Size = New System.Drawing.Size(41, 17)
        Me.LocationOption2.TabIndex = 2
        Me.LocationOption2.Text = "UR"
        Me.LocationOption2.UseVisualStyleBackColor = True
        '
        'LocationOption0
        '
        Me.LocationOption0.AutoSize = True
        Me.LocationOption0.Location = New System.Drawing.Point(7, 95)
        Me.LocationOption0.Name = "LocationOption0"
        Me.LocationOption0.Size = New System.Drawing.Size(37, 17)
        Me.LocationOption0.TabIndex = 1
        Me.LocationOption0.Text = "LL"
        Me.LocationOption0.UseVisualStyleBackColor = True
        '
        'LocationOption1
        '
        Me.LocationOption1.AutoSize = True
        Me.LocationOption1.Location = New System.Drawing.Point(7, 20)
        Me.LocationOption1.Name = "LocationOption1"
        Me.LocationOption1.Size = New System.Drawing.Size(39, 17)
        Me.LocationOption1.TabIndex = 0
        Me.LocationOption1.Text = "UL"
        Me.LocationOption1.UseVisualStyleBackColor = True
        '
        'AngleGroup
        '
        Me.AngleGroup.Controls.Add(Me.AngleComboBox)
        Me.AngleGroup.Controls.Add(Me.AngleCheckBox)
        Me.AngleGroup.Controls.Add(Me.AngleTextBox)
        Me.AngleGroup.Location = New System.Drawing.Point(7, 9)
        Me.AngleGroup.Name = "AngleGroup"
        Me.AngleGroup.Size = New System.Drawing.Size(272, 50)
        Me.AngleGroup.TabIndex = 0
        Me.AngleGroup.TabStop = False
        Me.AngleGroup.Text = "Angle"
        '
        'AngleComboBox
        '
        Me.AngleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AngleComboBox.FormattingEnabled = True
        Me.AngleComboBox.Location = New System.Drawing.Point(172, 18)
        Me.AngleComboBox.Name = "AngleComboBox"
        Me.AngleComboBox.Size = New System.Drawing.Size(92, 21)
        Me.AngleComboBox.TabIndex = 2
        Me.AngleComboBox.Visible = False
        '
        'AngleCheckBox
        '
        Me.AngleCheckBox.AutoSize = True
        Me.AngleCheckBox.Location = New System.Drawing.Point(90, 22)
        Me.AngleCheckBox.Name = "AngleCheckBox"
        Me.AngleCheckBox.Size = New System.Drawing.Size(75, 17)
        Me.AngleCheckBox.TabIndex = 1
        Me.AngleCheckBox.Text = "Input from:"
        Me.AngleCheckBox.UseVisualStyleBackColor = True
        '
        'AngleTextBox
        '
        Me.AngleTextBox.Location = New System.Drawing.Point(7, 19)
        Me.AngleTextBox.Name = "AngleTextBox"
        Me.AngleTextBox.Size = New System.Drawing.Size(77, 20)
        Me.AngleTextBox.TabIndex = 0
        Me.AngleTextBox.Text = "1"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(129, 25)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 32
        Me.UnitsLabel.Text = "Label3"
        Me.UnitsLabel.Visible = False
        '
        'PointsToRectanglesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PointsToRectanglesWizard"
        Me.Text = "Points To Rectangles Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.SizePage.ResumeLayout(False)
        Me.SizePage.PerformLayout()
        Me.HeightGroup.ResumeLayout(False)
        Me.HeightGroup.PerformLayout()
        Me.WidthGroup.ResumeLayout(False)
        Me.WidthGroup.PerformLayout()
        Me.AnglePage.ResumeLayout(False)
        Me.LocationGroup.ResumeLayout(False)
        Me.LocationGroup.PerformLayout()
        Me.AngleGroup.ResumeLayout(False)
        Me.AngleGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents SizePage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents AnglePage As NorlaTro.WizardPage
    Friend WithEvents AngleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LocationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LocationOption4 As System.Windows.Forms.RadioButton
    Friend WithEvents LocationOption3 As System.Windows.Forms.RadioButton
    Friend WithEvents LocationOption2 As System.Windows.Forms.RadioButton
    Friend WithEvents LocationOption0 As System.Windows.Forms.RadioButton
    Friend WithEvents LocationOption1 As System.Windows.Forms.RadioButton
    Friend WithEvents AngleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AngleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AngleComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents WidthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WidthComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents WidthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HeightGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HeightComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HeightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
End Class
End Namespace
