Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointsToRegularPolygonsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointsToRegularPolygonsWizard))
        Me.WizardControl = New NorlaTro.Wizard()
        Me.WizardPage1 = New NorlaTro.WizardPage()
        Me.labSides = New System.Windows.Forms.Label()
        Me.SidesTextBox = New System.Windows.Forms.TextBox()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.WizardPage2 = New NorlaTro.WizardPage()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.WidthGroup = New System.Windows.Forms.GroupBox()
        Me.WidthUnitsCombo = New System.Windows.Forms.ComboBox()
        Me.SizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.WidthTextBox = New System.Windows.Forms.TextBox()
        Me.labS2 = New System.Windows.Forms.Label()
        Me.labType = New System.Windows.Forms.Label()
        Me.TypeCombo = New System.Windows.Forms.ComboBox()
        Me.AngleGroup = New System.Windows.Forms.GroupBox()
        Me.AngleTextBox = New System.Windows.Forms.TextBox()
        Me.WizardControl.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WidthGroup.SuspendLayout()
        Me.AngleGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.WizardPage1)
        Me.WizardControl.Controls.Add(Me.WizardPage2)
        Me.WizardControl.HelpTitle = "Center Lines Wizard"
        Me.WizardControl.Location = New System.Drawing.Point(13, 15)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.WizardPage1)
        Me.WizardControl.Pages.Add(Me.WizardPage2)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.TypeCombo)
        Me.WizardPage1.Controls.Add(Me.labType)
        Me.WizardPage1.Controls.Add(Me.labSides)
        Me.WizardPage1.Controls.Add(Me.SidesTextBox)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = True
        Me.WizardPage1.HelpText = "Select a point layer."
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'labSides
        '
        Me.labSides.BackColor = System.Drawing.SystemColors.Control
        Me.labSides.Cursor = System.Windows.Forms.Cursors.Default
        Me.labSides.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labSides.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labSides.Location = New System.Drawing.Point(15, 133)
        Me.labSides.Name = "labSides"
        Me.labSides.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labSides.Size = New System.Drawing.Size(140, 17)
        Me.labSides.TabIndex = 21
        Me.labSides.Text = "Number of sides"
        Me.labSides.Visible = False
        '
        'SidesTextBox
        '
        Me.SidesTextBox.Location = New System.Drawing.Point(161, 130)
        Me.SidesTextBox.Name = "txtSides"
        Me.SidesTextBox.Size = New System.Drawing.Size(77, 20)
        Me.SidesTextBox.TabIndex = 20
        Me.SidesTextBox.Text = "3"
        Me.SidesTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.SidesTextBox.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 93)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 94)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 36)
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
        Me.labS1.Location = New System.Drawing.Point(15, 74)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Result point layer shape and shape length"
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
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Input point layer in map view"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.AngleGroup)
        Me.WizardPage2.Controls.Add(Me.UnitsLabel)
        Me.WizardPage2.Controls.Add(Me.WidthGroup)
        Me.WizardPage2.Controls.Add(Me.labS2)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "Select a point layer."
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(116, 25)
        Me.UnitsLabel.Name = "Label3"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 32
        Me.UnitsLabel.Text = "Units"
        '
        'WidthGroup
        '
        Me.WidthGroup.Controls.Add(Me.WidthUnitsCombo)
        Me.WidthGroup.Controls.Add(Me.SizeCheckBox)
        Me.WidthGroup.Controls.Add(Me.WidthTextBox)
        Me.WidthGroup.Location = New System.Drawing.Point(6, 54)
        Me.WidthGroup.Name = "fraWidth"
        Me.WidthGroup.Size = New System.Drawing.Size(272, 60)
        Me.WidthGroup.TabIndex = 23
        Me.WidthGroup.TabStop = False
        Me.WidthGroup.Text = "Maximum width of the generated polygons"
        '
        'WidthUnitsCombo
        '
        Me.WidthUnitsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WidthUnitsCombo.FormattingEnabled = True
        Me.WidthUnitsCombo.Location = New System.Drawing.Point(172, 25)
        Me.WidthUnitsCombo.Name = "lstWidth"
        Me.WidthUnitsCombo.Size = New System.Drawing.Size(92, 21)
        Me.WidthUnitsCombo.TabIndex = 2
        Me.WidthUnitsCombo.Visible = False
        '
        'SizeCheckBox
        '
        Me.SizeCheckBox.AutoSize = True
        Me.SizeCheckBox.Location = New System.Drawing.Point(90, 27)
        Me.SizeCheckBox.Name = "chkSize"
        Me.SizeCheckBox.Size = New System.Drawing.Size(71, 17)
        Me.SizeCheckBox.TabIndex = 1
        Me.SizeCheckBox.Text = "By Field"
        Me.SizeCheckBox.UseVisualStyleBackColor = True
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Location = New System.Drawing.Point(7, 25)
        Me.WidthTextBox.Name = "txtWidth"
        Me.WidthTextBox.Size = New System.Drawing.Size(77, 20)
        Me.WidthTextBox.TabIndex = 0
        Me.WidthTextBox.Text = "3"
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
        Me.labS2.Size = New System.Drawing.Size(95, 15)
        Me.labS2.TabIndex = 22
        Me.labS2.Text = "Maximum width"
        '
        'labType
        '
        Me.labType.BackColor = System.Drawing.SystemColors.Control
        Me.labType.Cursor = System.Windows.Forms.Cursors.Default
        Me.labType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labType.Location = New System.Drawing.Point(15, 170)
        Me.labType.Name = "labType"
        Me.labType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labType.Size = New System.Drawing.Size(140, 17)
        Me.labType.TabIndex = 22
        Me.labType.Text = "Result polygon type"
        Me.labType.Visible = False
        '
        'TypeCombo
        '
        Me.TypeCombo.FormattingEnabled = True
        Me.TypeCombo.Location = New System.Drawing.Point(161, 166)
        Me.TypeCombo.Name = "cmbType"
        Me.TypeCombo.Size = New System.Drawing.Size(77, 21)
        Me.TypeCombo.TabIndex = 23
        Me.TypeCombo.Visible = False
        '
        'AngleGroup
        '
        Me.AngleGroup.Controls.Add(Me.AngleTextBox)
        Me.AngleGroup.Location = New System.Drawing.Point(7, 130)
        Me.AngleGroup.Name = "fraAngle"
        Me.AngleGroup.Size = New System.Drawing.Size(272, 50)
        Me.AngleGroup.TabIndex = 33
        Me.AngleGroup.TabStop = False
        Me.AngleGroup.Text = "First polygon angle from horizon"
        '
        'AngleTextBox
        '
        Me.AngleTextBox.Location = New System.Drawing.Point(7, 19)
        Me.AngleTextBox.Name = "txtAngle"
        Me.AngleTextBox.Size = New System.Drawing.Size(77, 20)
        Me.AngleTextBox.TabIndex = 0
        Me.AngleTextBox.Text = "3"
        Me.AngleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PointsToRegularPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PointsToRegularPolygonsWizard"
        Me.Text = "Center Lines Wizard"
        Me.WizardControl.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.WidthGroup.ResumeLayout(False)
        Me.WidthGroup.PerformLayout()
        Me.AngleGroup.ResumeLayout(False)
        Me.AngleGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents WidthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WidthUnitsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Public WithEvents labSides As System.Windows.Forms.Label
    Friend WithEvents SidesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TypeCombo As System.Windows.Forms.ComboBox
    Public WithEvents labType As System.Windows.Forms.Label
    Friend WithEvents AngleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AngleTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
