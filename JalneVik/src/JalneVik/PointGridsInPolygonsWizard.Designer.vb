Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointGridsInPolygonsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointGridsInPolygonsWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.PageOne = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.PageTwo = New NorlaTro.WizardPage()
        Me.AngleGroup = New System.Windows.Forms.GroupBox()
        Me.AngleFieldCombo = New System.Windows.Forms.ComboBox()
        Me.AngleOptionCombo = New System.Windows.Forms.ComboBox()
        Me.AngleTextBox = New System.Windows.Forms.TextBox()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.WidthGroup = New System.Windows.Forms.GroupBox()
        Me.WidthList = New System.Windows.Forms.ComboBox()
        Me.SizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.WidthTextBox = New System.Windows.Forms.TextBox()
        Me.labS2 = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.PageOne.SuspendLayout()
        Me.PageTwo.SuspendLayout()
        Me.AngleGroup.SuspendLayout()
        Me.WidthGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.PageOne)
        Me.MainWizard.Controls.Add(Me.PageTwo)
        Me.MainWizard.HelpTitle = "Input Parameters"
        Me.MainWizard.Location = New System.Drawing.Point(13, 15)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.PageOne)
        Me.MainWizard.Pages.Add(Me.PageTwo)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'PageOne
        '
        Me.PageOne.BackEnabled = True
        Me.PageOne.Controls.Add(Me.cmdResultShape)
        Me.PageOne.Controls.Add(Me.txtResult)
        Me.PageOne.Controls.Add(Me.cmbLay)
        Me.PageOne.Controls.Add(Me.labS1)
        Me.PageOne.Controls.Add(Me.labS0)
        Me.PageOne.FinishEnabled = True
        Me.PageOne.HelpText = "Input"
        Me.PageOne.Location = New System.Drawing.Point(0, 50)
        Me.PageOne.Name = "WizardPage1"
        Me.PageOne.NextEnabled = False
        Me.PageOne.Size = New System.Drawing.Size(285, 200)
        Me.PageOne.TabIndex = 21
        Me.PageOne.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 130)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 131)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 53)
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
        Me.labS1.Location = New System.Drawing.Point(12, 110)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "output grid"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 33)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Input polygon feature layer"
        '
        'PageTwo
        '
        Me.PageTwo.BackEnabled = True
        Me.PageTwo.Controls.Add(Me.AngleGroup)
        Me.PageTwo.Controls.Add(Me.UnitsLabel)
        Me.PageTwo.Controls.Add(Me.WidthGroup)
        Me.PageTwo.Controls.Add(Me.labS2)
        Me.PageTwo.FinishEnabled = True
        Me.PageTwo.HelpText = "Input"
        Me.PageTwo.Location = New System.Drawing.Point(0, 50)
        Me.PageTwo.Name = "WizardPage2"
        Me.PageTwo.NextEnabled = False
        Me.PageTwo.Size = New System.Drawing.Size(285, 200)
        Me.PageTwo.TabIndex = 23
        Me.PageTwo.TabStop = False
        '
        'AngleGroup
        '
        Me.AngleGroup.Controls.Add(Me.AngleFieldCombo)
        Me.AngleGroup.Controls.Add(Me.AngleOptionCombo)
        Me.AngleGroup.Controls.Add(Me.AngleTextBox)
        Me.AngleGroup.Location = New System.Drawing.Point(7, 120)
        Me.AngleGroup.Name = "fraIDSelectionMethod"
        Me.AngleGroup.Size = New System.Drawing.Size(272, 54)
        Me.AngleGroup.TabIndex = 33
        Me.AngleGroup.TabStop = False
        Me.AngleGroup.Text = "Identification Field"
        '
        'AngleFieldCombo
        '
        Me.AngleFieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AngleFieldCombo.FormattingEnabled = True
        Me.AngleFieldCombo.Location = New System.Drawing.Point(171, 19)
        Me.AngleFieldCombo.Name = "cmbIDFieldList"
        Me.AngleFieldCombo.Size = New System.Drawing.Size(92, 21)
        Me.AngleFieldCombo.TabIndex = 4
        Me.AngleFieldCombo.Visible = False
        '
        'AngleOptionCombo
        '
        Me.AngleOptionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AngleOptionCombo.FormattingEnabled = True
        Me.AngleOptionCombo.Location = New System.Drawing.Point(6, 19)
        Me.AngleOptionCombo.Name = "cmbSelecttionOption"
        Me.AngleOptionCombo.Size = New System.Drawing.Size(92, 21)
        Me.AngleOptionCombo.TabIndex = 3
        Me.AngleOptionCombo.Visible = False
        '
        'AngleTextBox
        '
        Me.AngleTextBox.Location = New System.Drawing.Point(112, 19)
        Me.AngleTextBox.Name = "txtValue"
        Me.AngleTextBox.Size = New System.Drawing.Size(48, 20)
        Me.AngleTextBox.TabIndex = 0
        Me.AngleTextBox.Text = "3"
        Me.AngleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(116, 25)
        Me.UnitsLabel.Name = "lblSeparator"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 32
        Me.UnitsLabel.Text = "Value"
        '
        'WidthGroup
        '
        Me.WidthGroup.Controls.Add(Me.WidthList)
        Me.WidthGroup.Controls.Add(Me.SizeCheckBox)
        Me.WidthGroup.Controls.Add(Me.WidthTextBox)
        Me.WidthGroup.Location = New System.Drawing.Point(6, 54)
        Me.WidthGroup.Name = "fraOrientation"
        Me.WidthGroup.Size = New System.Drawing.Size(272, 60)
        Me.WidthGroup.TabIndex = 23
        Me.WidthGroup.TabStop = False
        Me.WidthGroup.Text = "Grid rotation"
        '
        'WidthList
        '
        Me.WidthList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WidthList.FormattingEnabled = True
        Me.WidthList.Location = New System.Drawing.Point(172, 25)
        Me.WidthList.Name = "cmbOrientationList"
        Me.WidthList.Size = New System.Drawing.Size(92, 21)
        Me.WidthList.TabIndex = 2
        Me.WidthList.Visible = False
        '
        'SizeCheckBox
        '
        Me.SizeCheckBox.AutoSize = True
        Me.SizeCheckBox.Location = New System.Drawing.Point(90, 27)
        Me.SizeCheckBox.Name = "chkAddField"
        Me.SizeCheckBox.Size = New System.Drawing.Size(71, 17)
        Me.SizeCheckBox.TabIndex = 1
        Me.SizeCheckBox.Text = "Use field"
        Me.SizeCheckBox.UseVisualStyleBackColor = True
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Location = New System.Drawing.Point(7, 25)
        Me.WidthTextBox.Name = "txtSearchDistance"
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
        Me.labS2.Text = "Grid spacing"
        '
        'PointGridsInPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PointGridsInPolygonsWizard"
        Me.Text = "Input Parameters"
        Me.MainWizard.ResumeLayout(False)
        Me.PageOne.ResumeLayout(False)
        Me.PageOne.PerformLayout()
        Me.PageTwo.ResumeLayout(False)
        Me.PageTwo.PerformLayout()
        Me.AngleGroup.ResumeLayout(False)
        Me.AngleGroup.PerformLayout()
        Me.WidthGroup.ResumeLayout(False)
        Me.WidthGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents PageOne As NorlaTro.WizardPage
    Friend WithEvents PageTwo As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents WidthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WidthList As System.Windows.Forms.ComboBox
    Friend WithEvents SizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents AngleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AngleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AngleOptionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents AngleFieldCombo As System.Windows.Forms.ComboBox
End Class
End Namespace
