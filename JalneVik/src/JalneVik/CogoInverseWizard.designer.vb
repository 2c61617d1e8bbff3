Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CogoInverseWizard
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CogoInverseWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.ZmCheckBox = New System.Windows.Forms.CheckBox
        Me.XyCheckBox = New System.Windows.Forms.CheckBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.DirectionPage = New NorlaTro.WizardPage
        Me.UnitGroup = New System.Windows.Forms.GroupBox
        Me.LinearTextBox = New System.Windows.Forms.TextBox
        Me.AngularTextBox = New System.Windows.Forms.TextBox
        Me.LinearLabel = New System.Windows.Forms.Label
        Me.AngularLabel = New System.Windows.Forms.Label
        Me.labDirType = New System.Windows.Forms.Label
        Me.Type3Radio = New System.Windows.Forms.RadioButton
        Me.Type2Radio = New System.Windows.Forms.RadioButton
        Me.Type1Radio = New System.Windows.Forms.RadioButton
        Me.Type0Radio = New System.Windows.Forms.RadioButton
        Me.OperationTypeGroup = New System.Windows.Forms.GroupBox
        Me.Unit4Radio = New System.Windows.Forms.RadioButton
        Me.Unit3Radio = New System.Windows.Forms.RadioButton
        Me.Unit2Radio = New System.Windows.Forms.RadioButton
        Me.Unit1Radio = New System.Windows.Forms.RadioButton
        Me.Unit0Radio = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.DirectionPage.SuspendLayout()
        Me.UnitGroup.SuspendLayout()
        Me.OperationTypeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.AutoSize = True
        Me.MainWizard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.DirectionPage)
        Me.MainWizard.HelpTitle = "COGO Inverse Wizard"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.DirectionPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.ZmCheckBox)
        Me.LayerPage.Controls.Add(Me.XyCheckBox)
        Me.LayerPage.Controls.Add(Me.labS2)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "SOurce layer can be any type, although Point layers produce fastest results."
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.PageScaled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'ZmCheckBox
        '
        Me.ZmCheckBox.AutoSize = True
        Me.ZmCheckBox.Location = New System.Drawing.Point(18, 170)
        Me.ZmCheckBox.Name = "chkZM"
        Me.ZmCheckBox.Size = New System.Drawing.Size(160, 17)
        Me.ZmCheckBox.TabIndex = 22
        Me.ZmCheckBox.Text = "Copy Z &&  M attributes"
        Me.ZmCheckBox.UseVisualStyleBackColor = True
        Me.ZmCheckBox.Visible = False
        '
        'XyCheckBox
        '
        Me.XyCheckBox.AutoSize = True
        Me.XyCheckBox.Location = New System.Drawing.Point(18, 147)
        Me.XyCheckBox.Name = "chkXY"
        Me.XyCheckBox.Size = New System.Drawing.Size(162, 17)
        Me.XyCheckBox.TabIndex = 21
        Me.XyCheckBox.Text = "Add Source XY  at Vertices"
        Me.XyCheckBox.UseVisualStyleBackColor = True
        Me.XyCheckBox.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 127)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 20
        Me.labS2.Text = "Source Points Options:"
        Me.labS2.Visible = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 91)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 36)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 71)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Line Feature Result Laye&r:"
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
        Me.labS0.Text = "Points Featur&e Layer:"
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 91)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        Me.cmdResultShape.Visible = False
        '
        'DirectionPage
        '
        Me.DirectionPage.BackEnabled = True
        Me.DirectionPage.Controls.Add(Me.UnitGroup)
        Me.DirectionPage.Controls.Add(Me.labDirType)
        Me.DirectionPage.Controls.Add(Me.Type3Radio)
        Me.DirectionPage.Controls.Add(Me.Type2Radio)
        Me.DirectionPage.Controls.Add(Me.Type1Radio)
        Me.DirectionPage.Controls.Add(Me.Type0Radio)
        Me.DirectionPage.Controls.Add(Me.OperationTypeGroup)
        Me.DirectionPage.Controls.Add(Me.Label2)
        Me.DirectionPage.FinishEnabled = False
        Me.DirectionPage.HelpText = "Optional Select the weight attribute field."
        Me.DirectionPage.Location = New System.Drawing.Point(0, 50)
        Me.DirectionPage.Name = "WizardPage2"
        Me.DirectionPage.NextEnabled = False
        Me.DirectionPage.PageScaled = False
        Me.DirectionPage.Size = New System.Drawing.Size(285, 200)
        Me.DirectionPage.TabIndex = 22
        Me.DirectionPage.TabStop = False
        '
        'UnitGroup
        '
        Me.UnitGroup.Controls.Add(Me.LinearTextBox)
        Me.UnitGroup.Controls.Add(Me.AngularTextBox)
        Me.UnitGroup.Controls.Add(Me.LinearLabel)
        Me.UnitGroup.Controls.Add(Me.AngularLabel)
        Me.UnitGroup.Location = New System.Drawing.Point(7, 140)
        Me.UnitGroup.Name = "GroupBox1"
        Me.UnitGroup.Size = New System.Drawing.Size(267, 53)
        Me.UnitGroup.TabIndex = 45
        Me.UnitGroup.TabStop = False
        Me.UnitGroup.Text = "Accuracy Precision"
        '
        'LinearTextBox
        '
        Me.LinearTextBox.Location = New System.Drawing.Point(57, 23)
        Me.LinearTextBox.Name = "txtLinear"
        Me.LinearTextBox.Size = New System.Drawing.Size(59, 20)
        Me.LinearTextBox.TabIndex = 3
        Me.LinearTextBox.Text = "0"
        Me.LinearTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AngularTextBox
        '
        Me.AngularTextBox.Location = New System.Drawing.Point(192, 23)
        Me.AngularTextBox.Name = "txtAngular"
        Me.AngularTextBox.Size = New System.Drawing.Size(59, 20)
        Me.AngularTextBox.TabIndex = 2
        Me.AngularTextBox.Text = "0"
        Me.AngularTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LinearLabel
        '
        Me.LinearLabel.AutoSize = True
        Me.LinearLabel.Location = New System.Drawing.Point(140, 26)
        Me.LinearLabel.Name = "Label3"
        Me.LinearLabel.Size = New System.Drawing.Size(46, 13)
        Me.LinearLabel.TabIndex = 1
        Me.LinearLabel.Text = "Angular"
        '
        'AngularLabel
        '
        Me.AngularLabel.AutoSize = True
        Me.AngularLabel.Location = New System.Drawing.Point(12, 26)
        Me.AngularLabel.Name = "Label1"
        Me.AngularLabel.Size = New System.Drawing.Size(39, 13)
        Me.AngularLabel.TabIndex = 0
        Me.AngularLabel.Text = "Linear"
        '
        'labDirType
        '
        Me.labDirType.BackColor = System.Drawing.SystemColors.Control
        Me.labDirType.Cursor = System.Windows.Forms.Cursors.Default
        Me.labDirType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDirType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labDirType.Location = New System.Drawing.Point(168, 12)
        Me.labDirType.Name = "labDirType"
        Me.labDirType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDirType.Size = New System.Drawing.Size(112, 13)
        Me.labDirType.TabIndex = 44
        Me.labDirType.Text = "Parallel"
        '
        'Type3Radio
        '
        Me.Type3Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Type3Radio.Image = CType(resources.GetObject("opType3.Image"), System.Drawing.Image)
        Me.Type3Radio.Location = New System.Drawing.Point(212, 28)
        Me.Type3Radio.Name = "opType3"
        Me.Type3Radio.Size = New System.Drawing.Size(70, 70)
        Me.Type3Radio.TabIndex = 43
        Me.Type3Radio.Tag = "Antiparallel"
        Me.Type3Radio.UseVisualStyleBackColor = True
        '
        'Type2Radio
        '
        Me.Type2Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Type2Radio.Image = CType(resources.GetObject("opType2.Image"), System.Drawing.Image)
        Me.Type2Radio.Location = New System.Drawing.Point(142, 28)
        Me.Type2Radio.Name = "opType2"
        Me.Type2Radio.Size = New System.Drawing.Size(70, 70)
        Me.Type2Radio.TabIndex = 42
        Me.Type2Radio.Tag = "Semi-Antiparallel"
        Me.Type2Radio.UseVisualStyleBackColor = True
        '
        'Type1Radio
        '
        Me.Type1Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Type1Radio.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Type1Radio.Image = CType(resources.GetObject("opType1.Image"), System.Drawing.Image)
        Me.Type1Radio.Location = New System.Drawing.Point(72, 28)
        Me.Type1Radio.Name = "opType1"
        Me.Type1Radio.Size = New System.Drawing.Size(70, 70)
        Me.Type1Radio.TabIndex = 41
        Me.Type1Radio.Tag = "Semi-Parallel"
        Me.Type1Radio.UseVisualStyleBackColor = True
        '
        'Type0Radio
        '
        Me.Type0Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Type0Radio.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Type0Radio.Checked = True
        Me.Type0Radio.Image = CType(resources.GetObject("opType0.Image"), System.Drawing.Image)
        Me.Type0Radio.Location = New System.Drawing.Point(2, 28)
        Me.Type0Radio.Name = "opType0"
        Me.Type0Radio.Size = New System.Drawing.Size(70, 70)
        Me.Type0Radio.TabIndex = 40
        Me.Type0Radio.TabStop = True
        Me.Type0Radio.Tag = "Parallel"
        Me.Type0Radio.UseVisualStyleBackColor = True
        '
        'OperationTypeGroup
        '
        Me.OperationTypeGroup.Controls.Add(Me.Unit4Radio)
        Me.OperationTypeGroup.Controls.Add(Me.Unit3Radio)
        Me.OperationTypeGroup.Controls.Add(Me.Unit2Radio)
        Me.OperationTypeGroup.Controls.Add(Me.Unit1Radio)
        Me.OperationTypeGroup.Controls.Add(Me.Unit0Radio)
        Me.OperationTypeGroup.Location = New System.Drawing.Point(6, 99)
        Me.OperationTypeGroup.Name = "fraDirUnits"
        Me.OperationTypeGroup.Size = New System.Drawing.Size(273, 41)
        Me.OperationTypeGroup.TabIndex = 39
        Me.OperationTypeGroup.TabStop = False
        Me.OperationTypeGroup.Text = "Direction Units"
        '
        'Unit4Radio
        '
        Me.Unit4Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Unit4Radio.Location = New System.Drawing.Point(222, 15)
        Me.Unit4Radio.Name = "opUnit4"
        Me.Unit4Radio.Size = New System.Drawing.Size(46, 20)
        Me.Unit4Radio.TabIndex = 4
        Me.Unit4Radio.Text = "Rad"
        Me.Unit4Radio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Unit4Radio.UseVisualStyleBackColor = True
        '
        'Unit3Radio
        '
        Me.Unit3Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Unit3Radio.Location = New System.Drawing.Point(168, 15)
        Me.Unit3Radio.Name = "opUnit3"
        Me.Unit3Radio.Size = New System.Drawing.Size(46, 20)
        Me.Unit3Radio.TabIndex = 3
        Me.Unit3Radio.Text = "Gra"
        Me.Unit3Radio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Unit3Radio.UseVisualStyleBackColor = True
        '
        'Unit2Radio
        '
        Me.Unit2Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Unit2Radio.Location = New System.Drawing.Point(114, 15)
        Me.Unit2Radio.Name = "opUnit2"
        Me.Unit2Radio.Size = New System.Drawing.Size(46, 20)
        Me.Unit2Radio.TabIndex = 2
        Me.Unit2Radio.Text = "Min"
        Me.Unit2Radio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Unit2Radio.UseVisualStyleBackColor = True
        '
        'Unit1Radio
        '
        Me.Unit1Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Unit1Radio.Location = New System.Drawing.Point(60, 15)
        Me.Unit1Radio.Name = "opUnit1"
        Me.Unit1Radio.Size = New System.Drawing.Size(46, 20)
        Me.Unit1Radio.TabIndex = 1
        Me.Unit1Radio.Text = "Dec"
        Me.Unit1Radio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Unit1Radio.UseVisualStyleBackColor = True
        '
        'Unit0Radio
        '
        Me.Unit0Radio.Appearance = System.Windows.Forms.Appearance.Button
        Me.Unit0Radio.Checked = True
        Me.Unit0Radio.Location = New System.Drawing.Point(6, 15)
        Me.Unit0Radio.Name = "opUnit0"
        Me.Unit0Radio.Size = New System.Drawing.Size(46, 20)
        Me.Unit0Radio.TabIndex = 0
        Me.Unit0Radio.TabStop = True
        Me.Unit0Radio.Text = "Deg"
        Me.Unit0Radio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Unit0Radio.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(7, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(155, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Meters ( Center of Earth ) :"
        '
        'CogoInverseWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "CogoInverseWizard"
        Me.Text = "COGO Inverse Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.DirectionPage.ResumeLayout(False)
        Me.UnitGroup.ResumeLayout(False)
        Me.UnitGroup.PerformLayout()
        Me.OperationTypeGroup.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents DirectionPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OperationTypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ZmCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents XyCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents Type3Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Type2Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Type1Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Type0Radio As System.Windows.Forms.RadioButton
    Public WithEvents labDirType As System.Windows.Forms.Label
    Friend WithEvents Unit4Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Unit3Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Unit2Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Unit1Radio As System.Windows.Forms.RadioButton
    Friend WithEvents Unit0Radio As System.Windows.Forms.RadioButton
    Friend WithEvents UnitGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LinearTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AngularTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LinearLabel As System.Windows.Forms.Label
    Friend WithEvents AngularLabel As System.Windows.Forms.Label
#End Region
End Class
End Namespace
