Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateRoutesWizard
	Inherits System.Windows.Forms.Form

	'Form reemplaza a Dispose para limpiar la lista de componentes.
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

	'Requerido por el Diseñador de Windows Forms
	Private components As System.ComponentModel.IContainer

	'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
	'Se puede modificar usando el Diseñador de Windows Forms.  
	'No lo modifique con el editor de código.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateRoutesWizard))
    Me.MainWizard = New NorlaTro.Wizard
    Me.LayerPage = New NorlaTro.WizardPage
    Me.SpatialRefGroup = New System.Windows.Forms.GroupBox
    Me.SpatialRefButton = New System.Windows.Forms.Button
    Me.SpatialRefLabel = New System.Windows.Forms.Label
    Me.cmbIdField = New System.Windows.Forms.ComboBox
    Me.labS2 = New System.Windows.Forms.Label
    Me.cmdResultShape = New System.Windows.Forms.Button
    Me.txtResult = New System.Windows.Forms.TextBox
    Me.cmbLay = New System.Windows.Forms.ComboBox
    Me.labS1 = New System.Windows.Forms.Label
    Me.labS0 = New System.Windows.Forms.Label
    Me.MethodPage = New NorlaTro.WizardPage
    Me.cmbMTo = New System.Windows.Forms.ComboBox
    Me.cmbMFrom = New System.Windows.Forms.ComboBox
    Me.Label4 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.cmbM = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.MethodFromToRadio = New System.Windows.Forms.RadioButton
    Me.MethodSingleRadio = New System.Windows.Forms.RadioButton
    Me.MethodNoneRadio = New System.Windows.Forms.RadioButton
    Me.Label3 = New System.Windows.Forms.Label
    Me.OptionsPage = New NorlaTro.WizardPage
    Me.SelectedOnlyCheck = New System.Windows.Forms.CheckBox
    Me.StartOptionsGroup = New System.Windows.Forms.GroupBox
    Me.StartOption3Radio = New System.Windows.Forms.RadioButton
    Me.StartOption2Radio = New System.Windows.Forms.RadioButton
    Me.StartOption1Radio = New System.Windows.Forms.RadioButton
    Me.StartOption0Radio = New System.Windows.Forms.RadioButton
    Me.Label5 = New System.Windows.Forms.Label
    Me.MainWizard.SuspendLayout()
    Me.LayerPage.SuspendLayout()
    Me.SpatialRefGroup.SuspendLayout()
    Me.MethodPage.SuspendLayout()
    Me.OptionsPage.SuspendLayout()
    Me.StartOptionsGroup.SuspendLayout()
    Me.SuspendLayout()
    '
    'MainWizard
    '
    Me.MainWizard.Controls.Add(Me.LayerPage)
    Me.MainWizard.Controls.Add(Me.MethodPage)
    Me.MainWizard.Controls.Add(Me.OptionsPage)
    Me.MainWizard.HelpTitle = App.ResourceLoader.ane(250935)
    Me.MainWizard.Location = New System.Drawing.Point(12, 12)
    Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
    Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
    Me.MainWizard.Name = App.ResourceLoader.ane(202133)
    Me.MainWizard.Pages.Add(Me.LayerPage)
    Me.MainWizard.Pages.Add(Me.MethodPage)
    Me.MainWizard.Pages.Add(Me.OptionsPage)
    Me.MainWizard.Size = New System.Drawing.Size(460, 290)
    Me.MainWizard.StartItemIndex = 0
    Me.MainWizard.TabIndex = 0
    '
    'LayerPage
    '
    Me.LayerPage.BackEnabled = True
    Me.LayerPage.Controls.Add(Me.SpatialRefGroup)
    Me.LayerPage.Controls.Add(Me.cmbIdField)
    Me.LayerPage.Controls.Add(Me.labS2)
    Me.LayerPage.Controls.Add(Me.cmdResultShape)
    Me.LayerPage.Controls.Add(Me.txtResult)
    Me.LayerPage.Controls.Add(Me.cmbLay)
    Me.LayerPage.Controls.Add(Me.labS1)
    Me.LayerPage.Controls.Add(Me.labS0)
    Me.LayerPage.FinishEnabled = False
    Me.LayerPage.HelpText = App.ResourceLoader.ane(22599)
    Me.LayerPage.Location = New System.Drawing.Point(0, 50)
    Me.LayerPage.Name = App.ResourceLoader.ane(202320)
    Me.LayerPage.NextEnabled = False
    Me.LayerPage.Size = New System.Drawing.Size(285, 200)
    Me.LayerPage.TabIndex = 21
    Me.LayerPage.TabStop = False
    '
    'SpatialRefGroup
    '
    Me.SpatialRefGroup.Controls.Add(Me.SpatialRefButton)
    Me.SpatialRefGroup.Controls.Add(Me.SpatialRefLabel)
    Me.SpatialRefGroup.Location = New System.Drawing.Point(9, 135)
    Me.SpatialRefGroup.Name = App.ResourceLoader.ane(209331)
    Me.SpatialRefGroup.Size = New System.Drawing.Size(273, 59)
    Me.SpatialRefGroup.TabIndex = 30
    Me.SpatialRefGroup.TabStop = False
    Me.SpatialRefGroup.Text = App.ResourceLoader.ane(209346)
    Me.SpatialRefGroup.Visible = False
    '
    'SpatialRefButton
    '
    Me.SpatialRefButton.Location = New System.Drawing.Point(6, 32)
    Me.SpatialRefButton.Name = App.ResourceLoader.ane(209395)
    Me.SpatialRefButton.Size = New System.Drawing.Size(249, 23)
    Me.SpatialRefButton.TabIndex = 1
    Me.SpatialRefButton.Text = App.ResourceLoader.ane(209410)
    Me.SpatialRefButton.UseVisualStyleBackColor = True
    '
    'SpatialRefLabel
    '
    Me.SpatialRefLabel.AutoSize = True
    Me.SpatialRefLabel.Location = New System.Drawing.Point(6, 16)
    Me.SpatialRefLabel.Name = App.ResourceLoader.ane(209473)
    Me.SpatialRefLabel.Size = New System.Drawing.Size(41, 13)
    Me.SpatialRefLabel.TabIndex = 0
    Me.SpatialRefLabel.Text = App.ResourceLoader.ane(209488)
    '
    'cmbIdField
    '
    Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
    Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbIdField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbIdField.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbIdField.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbIdField.Location = New System.Drawing.Point(171, 60)
    Me.cmbIdField.Name = App.ResourceLoader.ane(248971)
    Me.cmbIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbIdField.Size = New System.Drawing.Size(98, 22)
    Me.cmbIdField.TabIndex = 23
    Me.cmbIdField.Visible = False
    '
    'labS2
    '
    Me.labS2.BackColor = System.Drawing.SystemColors.Control
    Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS2.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS2.Location = New System.Drawing.Point(6, 63)
    Me.labS2.Name = App.ResourceLoader.ane(202910)
    Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS2.Size = New System.Drawing.Size(159, 18)
    Me.labS2.TabIndex = 22
    Me.labS2.Text = App.ResourceLoader.ane(248992)
    Me.labS2.Visible = False
    '
    'cmdResultShape
    '
    Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
    Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.ane(137187)), System.Drawing.Image)
    Me.cmdResultShape.Location = New System.Drawing.Point(244, 108)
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
    Me.txtResult.Location = New System.Drawing.Point(15, 109)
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
    Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbLay.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbLay.Location = New System.Drawing.Point(15, 28)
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
    Me.labS1.Location = New System.Drawing.Point(6, 88)
    Me.labS1.Name = App.ResourceLoader.ane(202639)
    Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS1.Size = New System.Drawing.Size(266, 17)
    Me.labS1.TabIndex = 16
    Me.labS1.Text = App.ResourceLoader.ane(209183)
    Me.labS1.Visible = False
    '
    'labS0
    '
    Me.labS0.BackColor = System.Drawing.SystemColors.Control
    Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS0.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS0.Location = New System.Drawing.Point(6, 12)
    Me.labS0.Name = App.ResourceLoader.ane(202712)
    Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS0.Size = New System.Drawing.Size(221, 17)
    Me.labS0.TabIndex = 15
    Me.labS0.Text = App.ResourceLoader.ane(221012)
    '
    'MethodPage
    '
    Me.MethodPage.BackEnabled = True
    Me.MethodPage.Controls.Add(Me.cmbMTo)
    Me.MethodPage.Controls.Add(Me.cmbMFrom)
    Me.MethodPage.Controls.Add(Me.Label4)
    Me.MethodPage.Controls.Add(Me.Label2)
    Me.MethodPage.Controls.Add(Me.cmbM)
    Me.MethodPage.Controls.Add(Me.Label1)
    Me.MethodPage.Controls.Add(Me.MethodFromToRadio)
    Me.MethodPage.Controls.Add(Me.MethodSingleRadio)
    Me.MethodPage.Controls.Add(Me.MethodNoneRadio)
    Me.MethodPage.Controls.Add(Me.Label3)
    Me.MethodPage.FinishEnabled = True
    Me.MethodPage.HelpText = App.ResourceLoader.ane(22599)
    Me.MethodPage.Location = New System.Drawing.Point(0, 50)
    Me.MethodPage.Name = App.ResourceLoader.ane(202774)
    Me.MethodPage.NextEnabled = False
    Me.MethodPage.Size = New System.Drawing.Size(285, 200)
    Me.MethodPage.TabIndex = 23
    Me.MethodPage.TabStop = False
    '
    'cmbMTo
    '
    Me.cmbMTo.BackColor = System.Drawing.SystemColors.Window
    Me.cmbMTo.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbMTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbMTo.Enabled = False
    Me.cmbMTo.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbMTo.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbMTo.Location = New System.Drawing.Point(162, 172)
    Me.cmbMTo.Name = App.ResourceLoader.ane(250962)
    Me.cmbMTo.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbMTo.Size = New System.Drawing.Size(98, 22)
    Me.cmbMTo.TabIndex = 31
    '
    'cmbMFrom
    '
    Me.cmbMFrom.BackColor = System.Drawing.SystemColors.Window
    Me.cmbMFrom.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbMFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbMFrom.Enabled = False
    Me.cmbMFrom.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbMFrom.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbMFrom.Location = New System.Drawing.Point(18, 172)
    Me.cmbMFrom.Name = App.ResourceLoader.ane(250975)
    Me.cmbMFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbMFrom.Size = New System.Drawing.Size(98, 22)
    Me.cmbMFrom.TabIndex = 30
    '
    'Label4
    '
    Me.Label4.BackColor = System.Drawing.SystemColors.Control
    Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label4.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label4.Location = New System.Drawing.Point(159, 154)
    Me.Label4.Name = App.ResourceLoader.ane(134423)
    Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label4.Size = New System.Drawing.Size(102, 17)
    Me.Label4.TabIndex = 29
    Me.Label4.Text = App.ResourceLoader.ane(250992)
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.SystemColors.Control
    Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label2.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label2.Location = New System.Drawing.Point(15, 154)
    Me.Label2.Name = App.ResourceLoader.ane(136238)
    Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label2.Size = New System.Drawing.Size(101, 17)
    Me.Label2.TabIndex = 28
    Me.Label2.Text = App.ResourceLoader.ane(251025)
    '
    'cmbM
    '
    Me.cmbM.BackColor = System.Drawing.SystemColors.Window
    Me.cmbM.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbM.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbM.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbM.Location = New System.Drawing.Point(107, 96)
    Me.cmbM.Name = App.ResourceLoader.ane(215383)
    Me.cmbM.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbM.Size = New System.Drawing.Size(98, 22)
    Me.cmbM.TabIndex = 27
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(15, 101)
    Me.Label1.Name = App.ResourceLoader.ane(136266)
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(86, 17)
    Me.Label1.TabIndex = 26
    Me.Label1.Text = App.ResourceLoader.ane(251062)
    '
    'MethodFromToRadio
    '
    Me.MethodFromToRadio.AutoSize = True
    Me.MethodFromToRadio.Location = New System.Drawing.Point(9, 134)
    Me.MethodFromToRadio.Name = App.ResourceLoader.ane(212277)
    Me.MethodFromToRadio.Size = New System.Drawing.Size(224, 17)
    Me.MethodFromToRadio.TabIndex = 25
    Me.MethodFromToRadio.TabStop = True
    Me.MethodFromToRadio.Text = App.ResourceLoader.ane(251089)
    Me.MethodFromToRadio.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.MethodFromToRadio.UseVisualStyleBackColor = True
    '
    'MethodSingleRadio
    '
    Me.MethodSingleRadio.AutoSize = True
    Me.MethodSingleRadio.Checked = True
    Me.MethodSingleRadio.Location = New System.Drawing.Point(9, 75)
    Me.MethodSingleRadio.Name = App.ResourceLoader.ane(212299)
    Me.MethodSingleRadio.Size = New System.Drawing.Size(217, 17)
    Me.MethodSingleRadio.TabIndex = 24
    Me.MethodSingleRadio.TabStop = True
    Me.MethodSingleRadio.Text = App.ResourceLoader.ane(251178)
    Me.MethodSingleRadio.UseVisualStyleBackColor = True
    '
    'MethodNoneRadio
    '
    Me.MethodNoneRadio.Location = New System.Drawing.Point(9, 36)
    Me.MethodNoneRadio.Name = App.ResourceLoader.ane(249210)
    Me.MethodNoneRadio.Size = New System.Drawing.Size(252, 33)
    Me.MethodNoneRadio.TabIndex = 23
    Me.MethodNoneRadio.Text = App.ResourceLoader.ane(251263)
    Me.MethodNoneRadio.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.BackColor = System.Drawing.SystemColors.Control
    Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label3.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label3.Location = New System.Drawing.Point(6, 16)
    Me.Label3.Name = App.ResourceLoader.ane(136190)
    Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label3.Size = New System.Drawing.Size(264, 17)
    Me.Label3.TabIndex = 22
    Me.Label3.Text = App.ResourceLoader.ane(251407)
    '
    'OptionsPage
    '
    Me.OptionsPage.BackEnabled = True
    Me.OptionsPage.Controls.Add(Me.SelectedOnlyCheck)
    Me.OptionsPage.Controls.Add(Me.StartOptionsGroup)
    Me.OptionsPage.FinishEnabled = False
    Me.OptionsPage.HelpText = App.ResourceLoader.ane(210676)
    Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
    Me.OptionsPage.Name = App.ResourceLoader.ane(212366)
    Me.OptionsPage.NextEnabled = False
    Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
    Me.OptionsPage.TabIndex = 24
    Me.OptionsPage.TabStop = False
    '
    'SelectedOnlyCheck
    '
    Me.SelectedOnlyCheck.Location = New System.Drawing.Point(15, 150)
    Me.SelectedOnlyCheck.Name = App.ResourceLoader.ane(249804)
    Me.SelectedOnlyCheck.Size = New System.Drawing.Size(264, 34)
    Me.SelectedOnlyCheck.TabIndex = 1
    Me.SelectedOnlyCheck.Text = App.ResourceLoader.ane(249827)
    Me.SelectedOnlyCheck.UseVisualStyleBackColor = True
    '
    'StartOptionsGroup
    '
    Me.StartOptionsGroup.Controls.Add(Me.StartOption3Radio)
    Me.StartOptionsGroup.Controls.Add(Me.StartOption2Radio)
    Me.StartOptionsGroup.Controls.Add(Me.StartOption1Radio)
    Me.StartOptionsGroup.Controls.Add(Me.StartOption0Radio)
    Me.StartOptionsGroup.Controls.Add(Me.Label5)
    Me.StartOptionsGroup.Location = New System.Drawing.Point(6, 19)
    Me.StartOptionsGroup.Name = App.ResourceLoader.ane(134238)
    Me.StartOptionsGroup.Size = New System.Drawing.Size(273, 115)
    Me.StartOptionsGroup.TabIndex = 0
    Me.StartOptionsGroup.TabStop = False
    Me.StartOptionsGroup.Text = App.ResourceLoader.ane(251504)
    '
    'StartOption3Radio
    '
    Me.StartOption3Radio.AutoSize = True
    Me.StartOption3Radio.Location = New System.Drawing.Point(144, 86)
    Me.StartOption3Radio.Name = App.ResourceLoader.ane(251567)
    Me.StartOption3Radio.Size = New System.Drawing.Size(82, 17)
    Me.StartOption3Radio.TabIndex = 31
    Me.StartOption3Radio.TabStop = True
    Me.StartOption3Radio.Text = App.ResourceLoader.ane(251584)
    Me.StartOption3Radio.UseVisualStyleBackColor = True
    '
    'StartOption2Radio
    '
    Me.StartOption2Radio.AutoSize = True
    Me.StartOption2Radio.Location = New System.Drawing.Point(9, 86)
    Me.StartOption2Radio.Name = App.ResourceLoader.ane(251607)
    Me.StartOption2Radio.Size = New System.Drawing.Size(75, 17)
    Me.StartOption2Radio.TabIndex = 30
    Me.StartOption2Radio.TabStop = True
    Me.StartOption2Radio.Text = App.ResourceLoader.ane(251624)
    Me.StartOption2Radio.UseVisualStyleBackColor = True
    '
    'StartOption1Radio
    '
    Me.StartOption1Radio.AutoSize = True
    Me.StartOption1Radio.Location = New System.Drawing.Point(144, 50)
    Me.StartOption1Radio.Name = App.ResourceLoader.ane(250096)
    Me.StartOption1Radio.Size = New System.Drawing.Size(82, 17)
    Me.StartOption1Radio.TabIndex = 29
    Me.StartOption1Radio.TabStop = True
    Me.StartOption1Radio.Text = App.ResourceLoader.ane(251645)
    Me.StartOption1Radio.UseVisualStyleBackColor = True
    '
    'StartOption0Radio
    '
    Me.StartOption0Radio.AutoSize = True
    Me.StartOption0Radio.Checked = True
    Me.StartOption0Radio.Location = New System.Drawing.Point(9, 50)
    Me.StartOption0Radio.Name = App.ResourceLoader.ane(250180)
    Me.StartOption0Radio.Size = New System.Drawing.Size(75, 17)
    Me.StartOption0Radio.TabIndex = 28
    Me.StartOption0Radio.TabStop = True
    Me.StartOption0Radio.Text = App.ResourceLoader.ane(251668)
    Me.StartOption0Radio.UseVisualStyleBackColor = True
    '
    'Label5
    '
    Me.Label5.BackColor = System.Drawing.SystemColors.Control
    Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label5.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label5.Location = New System.Drawing.Point(6, 16)
    Me.Label5.Name = App.ResourceLoader.ane(134373)
    Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label5.Size = New System.Drawing.Size(261, 31)
    Me.Label5.TabIndex = 27
    Me.Label5.Text = App.ResourceLoader.ane(251689)
    '
    'CreateRoutesWizard
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(484, 308)
    Me.Controls.Add(Me.MainWizard)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = True
    Me.Name = App.ResourceLoader.ane(251887)
    Me.Text = App.ResourceLoader.ane(251924)
    Me.MainWizard.ResumeLayout(False)
    Me.LayerPage.ResumeLayout(False)
    Me.LayerPage.PerformLayout()
    Me.SpatialRefGroup.ResumeLayout(False)
    Me.SpatialRefGroup.PerformLayout()
    Me.MethodPage.ResumeLayout(False)
    Me.MethodPage.PerformLayout()
    Me.OptionsPage.ResumeLayout(False)
    Me.StartOptionsGroup.ResumeLayout(False)
    Me.StartOptionsGroup.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents MainWizard As NorlaTro.Wizard
  Friend WithEvents LayerPage As NorlaTro.WizardPage
  Friend WithEvents MethodPage As NorlaTro.WizardPage
  Public WithEvents cmdResultShape As System.Windows.Forms.Button
  Public WithEvents txtResult As System.Windows.Forms.TextBox
  Public WithEvents cmbLay As System.Windows.Forms.ComboBox
  Public WithEvents labS1 As System.Windows.Forms.Label
  Public WithEvents labS0 As System.Windows.Forms.Label
  Public WithEvents Label3 As System.Windows.Forms.Label
  Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
  Public WithEvents labS2 As System.Windows.Forms.Label
  Friend WithEvents OptionsPage As NorlaTro.WizardPage
  Friend WithEvents SpatialRefGroup As System.Windows.Forms.GroupBox
  Friend WithEvents SpatialRefButton As System.Windows.Forms.Button
  Friend WithEvents SpatialRefLabel As System.Windows.Forms.Label
  Friend WithEvents MethodFromToRadio As System.Windows.Forms.RadioButton
  Friend WithEvents MethodSingleRadio As System.Windows.Forms.RadioButton
  Friend WithEvents MethodNoneRadio As System.Windows.Forms.RadioButton
  Public WithEvents cmbMTo As System.Windows.Forms.ComboBox
  Public WithEvents cmbMFrom As System.Windows.Forms.ComboBox
  Public WithEvents Label4 As System.Windows.Forms.Label
  Public WithEvents Label2 As System.Windows.Forms.Label
  Public WithEvents cmbM As System.Windows.Forms.ComboBox
  Public WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents SelectedOnlyCheck As System.Windows.Forms.CheckBox
  Friend WithEvents StartOptionsGroup As System.Windows.Forms.GroupBox
  Friend WithEvents StartOption3Radio As System.Windows.Forms.RadioButton
  Friend WithEvents StartOption2Radio As System.Windows.Forms.RadioButton
  Friend WithEvents StartOption1Radio As System.Windows.Forms.RadioButton
  Friend WithEvents StartOption0Radio As System.Windows.Forms.RadioButton
  Public WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
