Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrateRoutesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrateRoutesWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.SourcePage = New NorlaTro.WizardPage
        Me.SRefGroup = New System.Windows.Forms.GroupBox
        Me.SRefButton = New System.Windows.Forms.Button
        Me.SRefLabel = New System.Windows.Forms.Label
        Me.cmbIdField = New System.Windows.Forms.ComboBox
        Me.IdFieldLabel = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerCombo = New System.Windows.Forms.ComboBox
        Me.LayerLabel = New System.Windows.Forms.Label
        Me.SourceLabel = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.MeasureGroup = New System.Windows.Forms.GroupBox
        Me.NoMeasureRadio = New System.Windows.Forms.RadioButton
        Me.UseMeasureRadio = New System.Windows.Forms.RadioButton
        Me.ToleranceGroup = New System.Windows.Forms.GroupBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.DistanceTextBox = New System.Windows.Forms.TextBox
        Me.MeasureCombo = New System.Windows.Forms.ComboBox
        Me.cmbPointId = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.RouteLayerCombo = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TolerancePage = New NorlaTro.WizardPage
        Me.InterpolateGroup = New System.Windows.Forms.GroupBox
        Me.InterpolateCheck2 = New System.Windows.Forms.CheckBox
        Me.InterpolateCheck1 = New System.Windows.Forms.CheckBox
        Me.InterpolateCheck0 = New System.Windows.Forms.CheckBox
        Me.SelectedOnlyCheck = New System.Windows.Forms.CheckBox
        Me.StartOptionGroup = New System.Windows.Forms.GroupBox
        Me.StartFromFirstRadio = New System.Windows.Forms.RadioButton
        Me.StartFromLastRadio = New System.Windows.Forms.RadioButton
        Me.MainWizard.SuspendLayout()
        Me.SourcePage.SuspendLayout()
        Me.SRefGroup.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.MeasureGroup.SuspendLayout()
        Me.ToleranceGroup.SuspendLayout()
        Me.TolerancePage.SuspendLayout()
        Me.InterpolateGroup.SuspendLayout()
        Me.StartOptionGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.SourcePage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.Controls.Add(Me.TolerancePage)
        Me.MainWizard.HelpTitle = ResourceLoader.ane(248938)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = ResourceLoader.ane(202133)
        Me.MainWizard.Pages.Add(Me.SourcePage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Pages.Add(Me.TolerancePage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'SourcePage
        '
        Me.SourcePage.BackEnabled = True
        Me.SourcePage.Controls.Add(Me.SRefGroup)
        Me.SourcePage.Controls.Add(Me.cmbIdField)
        Me.SourcePage.Controls.Add(Me.IdFieldLabel)
        Me.SourcePage.Controls.Add(Me.cmdResultShape)
        Me.SourcePage.Controls.Add(Me.txtResult)
        Me.SourcePage.Controls.Add(Me.LayerCombo)
        Me.SourcePage.Controls.Add(Me.LayerLabel)
        Me.SourcePage.Controls.Add(Me.SourceLabel)
        Me.SourcePage.FinishEnabled = False
        Me.SourcePage.HelpText = ResourceLoader.ane(22599)
        Me.SourcePage.Location = New System.Drawing.Point(0, 50)
        Me.SourcePage.Name = ResourceLoader.ane(202320)
        Me.SourcePage.NextEnabled = False
        Me.SourcePage.Size = New System.Drawing.Size(285, 200)
        Me.SourcePage.TabIndex = 21
        Me.SourcePage.TabStop = False
        '
        'SRefGroup
        '
        Me.SRefGroup.Controls.Add(Me.SRefButton)
        Me.SRefGroup.Controls.Add(Me.SRefLabel)
        Me.SRefGroup.Location = New System.Drawing.Point(9, 135)
        Me.SRefGroup.Name = ResourceLoader.ane(209331)
        Me.SRefGroup.Size = New System.Drawing.Size(273, 59)
        Me.SRefGroup.TabIndex = 30
        Me.SRefGroup.TabStop = False
        Me.SRefGroup.Text = ResourceLoader.ane(209346)
        Me.SRefGroup.Visible = False
        '
        'SRefButton
        '
        Me.SRefButton.Location = New System.Drawing.Point(6, 32)
        Me.SRefButton.Name = ResourceLoader.ane(209395)
        Me.SRefButton.Size = New System.Drawing.Size(249, 23)
        Me.SRefButton.TabIndex = 1
        Me.SRefButton.Text = ResourceLoader.ane(209410)
        Me.SRefButton.UseVisualStyleBackColor = True
        '
        'SRefLabel
        '
        Me.SRefLabel.AutoSize = True
        Me.SRefLabel.Location = New System.Drawing.Point(6, 16)
        Me.SRefLabel.Name = ResourceLoader.ane(209473)
        Me.SRefLabel.Size = New System.Drawing.Size(41, 13)
        Me.SRefLabel.TabIndex = 0
        Me.SRefLabel.Text = ResourceLoader.ane(209488)
        '
        'cmbIdField
        '
        Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbIdField.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIdField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbIdField.Location = New System.Drawing.Point(171, 60)
        Me.cmbIdField.Name = ResourceLoader.ane(248971)
        Me.cmbIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbIdField.Size = New System.Drawing.Size(98, 22)
        Me.cmbIdField.TabIndex = 23
        Me.cmbIdField.Visible = False
        '
        'IdFieldLabel
        '
        Me.IdFieldLabel.BackColor = System.Drawing.SystemColors.Control
        Me.IdFieldLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IdFieldLabel.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IdFieldLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IdFieldLabel.Location = New System.Drawing.Point(6, 63)
        Me.IdFieldLabel.Name = ResourceLoader.ane(202910)
        Me.IdFieldLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IdFieldLabel.Size = New System.Drawing.Size(159, 18)
        Me.IdFieldLabel.TabIndex = 22
        Me.IdFieldLabel.Text = ResourceLoader.ane(248992)
        Me.IdFieldLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(ResourceLoader.ane(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 108)
        Me.cmdResultShape.Name = ResourceLoader.ane(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 109)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = ResourceLoader.ane(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerCombo
        '
        Me.LayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerCombo.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerCombo.Location = New System.Drawing.Point(15, 28)
        Me.LayerCombo.Name = ResourceLoader.ane(202699)
        Me.LayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.LayerCombo.TabIndex = 17
        '
        'LayerLabel
        '
        Me.LayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerLabel.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerLabel.Location = New System.Drawing.Point(6, 88)
        Me.LayerLabel.Name = ResourceLoader.ane(202639)
        Me.LayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerLabel.Size = New System.Drawing.Size(266, 17)
        Me.LayerLabel.TabIndex = 16
        Me.LayerLabel.Text = ResourceLoader.ane(209183)
        Me.LayerLabel.Visible = False
        '
        'SourceLabel
        '
        Me.SourceLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SourceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SourceLabel.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SourceLabel.Location = New System.Drawing.Point(6, 12)
        Me.SourceLabel.Name = ResourceLoader.ane(202712)
        Me.SourceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceLabel.Size = New System.Drawing.Size(221, 17)
        Me.SourceLabel.TabIndex = 15
        Me.SourceLabel.Text = ResourceLoader.ane(221012)
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.MeasureGroup)
        Me.OptionsPage.Controls.Add(Me.ToleranceGroup)
        Me.OptionsPage.Controls.Add(Me.MeasureCombo)
        Me.OptionsPage.Controls.Add(Me.cmbPointId)
        Me.OptionsPage.Controls.Add(Me.Label4)
        Me.OptionsPage.Controls.Add(Me.Label2)
        Me.OptionsPage.Controls.Add(Me.RouteLayerCombo)
        Me.OptionsPage.Controls.Add(Me.Label1)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = ResourceLoader.ane(22599)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = ResourceLoader.ane(202774)
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'MeasureGroup
        '
        Me.MeasureGroup.Controls.Add(Me.NoMeasureRadio)
        Me.MeasureGroup.Controls.Add(Me.UseMeasureRadio)
        Me.MeasureGroup.Location = New System.Drawing.Point(3, 57)
        Me.MeasureGroup.Name = ResourceLoader.ane(249059)
        Me.MeasureGroup.Size = New System.Drawing.Size(277, 43)
        Me.MeasureGroup.TabIndex = 33
        Me.MeasureGroup.TabStop = False
        Me.MeasureGroup.Text = ResourceLoader.ane(249078)
        '
        'NoMeasureRadio
        '
        Me.NoMeasureRadio.AutoSize = True
        Me.NoMeasureRadio.Location = New System.Drawing.Point(133, 19)
        Me.NoMeasureRadio.Name = ResourceLoader.ane(212299)
        Me.NoMeasureRadio.Size = New System.Drawing.Size(110, 17)
        Me.NoMeasureRadio.TabIndex = 26
        Me.NoMeasureRadio.Text = ResourceLoader.ane(249175)
        Me.NoMeasureRadio.UseVisualStyleBackColor = True
        '
        'UseMeasureRadio
        '
        Me.UseMeasureRadio.AutoSize = True
        Me.UseMeasureRadio.Checked = True
        Me.UseMeasureRadio.Location = New System.Drawing.Point(7, 19)
        Me.UseMeasureRadio.Name = ResourceLoader.ane(249210)
        Me.UseMeasureRadio.Size = New System.Drawing.Size(89, 17)
        Me.UseMeasureRadio.TabIndex = 25
        Me.UseMeasureRadio.TabStop = True
        Me.UseMeasureRadio.Text = ResourceLoader.ane(249217)
        Me.UseMeasureRadio.UseVisualStyleBackColor = True
        '
        'ToleranceGroup
        '
        Me.ToleranceGroup.Controls.Add(Me.UnitsLabel)
        Me.ToleranceGroup.Controls.Add(Me.DistanceTextBox)
        Me.ToleranceGroup.Location = New System.Drawing.Point(3, 149)
        Me.ToleranceGroup.Name = ResourceLoader.ane(249248)
        Me.ToleranceGroup.Size = New System.Drawing.Size(277, 46)
        Me.ToleranceGroup.TabIndex = 32
        Me.ToleranceGroup.TabStop = False
        Me.ToleranceGroup.Text = ResourceLoader.ane(249261)
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(163, 21)
        Me.UnitsLabel.Name = ResourceLoader.ane(204935)
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 30
        Me.UnitsLabel.Text = ResourceLoader.ane(130108)
        '
        'DistanceTextBox
        '
        Me.DistanceTextBox.Location = New System.Drawing.Point(7, 18)
        Me.DistanceTextBox.Name = ResourceLoader.ane(209503)
        Me.DistanceTextBox.Size = New System.Drawing.Size(150, 20)
        Me.DistanceTextBox.TabIndex = 29
        '
        'MeasureCombo
        '
        Me.MeasureCombo.BackColor = System.Drawing.SystemColors.Window
        Me.MeasureCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.MeasureCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MeasureCombo.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasureCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MeasureCombo.Location = New System.Drawing.Point(157, 124)
        Me.MeasureCombo.Name = ResourceLoader.ane(215383)
        Me.MeasureCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MeasureCombo.Size = New System.Drawing.Size(115, 22)
        Me.MeasureCombo.TabIndex = 31
        '
        'cmbPointId
        '
        Me.cmbPointId.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPointId.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbPointId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPointId.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPointId.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbPointId.Location = New System.Drawing.Point(9, 124)
        Me.cmbPointId.Name = ResourceLoader.ane(249312)
        Me.cmbPointId.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbPointId.Size = New System.Drawing.Size(107, 22)
        Me.cmbPointId.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(153, 107)
        Me.Label4.Name = ResourceLoader.ane(134423)
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(126, 17)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = ResourceLoader.ane(249333)
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 107)
        Me.Label2.Name = ResourceLoader.ane(136238)
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(130, 17)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = ResourceLoader.ane(249382)
        '
        'RouteLayerCombo
        '
        Me.RouteLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.RouteLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.RouteLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RouteLayerCombo.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RouteLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RouteLayerCombo.Location = New System.Drawing.Point(9, 26)
        Me.RouteLayerCombo.Name = ResourceLoader.ane(202624)
        Me.RouteLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RouteLayerCombo.Size = New System.Drawing.Size(263, 22)
        Me.RouteLayerCombo.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(7, 12)
        Me.Label1.Name = ResourceLoader.ane(136266)
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(110, 17)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = ResourceLoader.ane(249431)
        '
        'TolerancePage
        '
        Me.TolerancePage.BackEnabled = True
        Me.TolerancePage.Controls.Add(Me.InterpolateGroup)
        Me.TolerancePage.Controls.Add(Me.SelectedOnlyCheck)
        Me.TolerancePage.Controls.Add(Me.StartOptionGroup)
        Me.TolerancePage.FinishEnabled = False
        Me.TolerancePage.HelpText = ResourceLoader.ane(210676)
        Me.TolerancePage.Location = New System.Drawing.Point(0, 50)
        Me.TolerancePage.Name = ResourceLoader.ane(212366)
        Me.TolerancePage.NextEnabled = False
        Me.TolerancePage.Size = New System.Drawing.Size(285, 200)
        Me.TolerancePage.TabIndex = 24
        Me.TolerancePage.TabStop = False
        '
        'InterpolateGroup
        '
        Me.InterpolateGroup.Controls.Add(Me.InterpolateCheck2)
        Me.InterpolateGroup.Controls.Add(Me.InterpolateCheck1)
        Me.InterpolateGroup.Controls.Add(Me.InterpolateCheck0)
        Me.InterpolateGroup.Location = New System.Drawing.Point(6, 71)
        Me.InterpolateGroup.Name = ResourceLoader.ane(134535)
        Me.InterpolateGroup.Size = New System.Drawing.Size(274, 88)
        Me.InterpolateGroup.TabIndex = 2
        Me.InterpolateGroup.TabStop = False
        Me.InterpolateGroup.Text = ResourceLoader.ane(134535)
        '
        'InterpolateCheck2
        '
        Me.InterpolateCheck2.AutoSize = True
        Me.InterpolateCheck2.Checked = True
        Me.InterpolateCheck2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InterpolateCheck2.Location = New System.Drawing.Point(10, 66)
        Me.InterpolateCheck2.Name = ResourceLoader.ane(249474)
        Me.InterpolateCheck2.Size = New System.Drawing.Size(193, 17)
        Me.InterpolateCheck2.TabIndex = 2
        Me.InterpolateCheck2.Text = ResourceLoader.ane(249505)
        Me.InterpolateCheck2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.InterpolateCheck2.UseVisualStyleBackColor = True
        '
        'InterpolateCheck1
        '
        Me.InterpolateCheck1.AutoSize = True
        Me.InterpolateCheck1.Checked = True
        Me.InterpolateCheck1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InterpolateCheck1.Location = New System.Drawing.Point(10, 41)
        Me.InterpolateCheck1.Name = ResourceLoader.ane(249582)
        Me.InterpolateCheck1.Size = New System.Drawing.Size(210, 17)
        Me.InterpolateCheck1.TabIndex = 1
        Me.InterpolateCheck1.Text = ResourceLoader.ane(249613)
        Me.InterpolateCheck1.UseVisualStyleBackColor = True
        '
        'InterpolateCheck0
        '
        Me.InterpolateCheck0.AutoSize = True
        Me.InterpolateCheck0.Checked = True
        Me.InterpolateCheck0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InterpolateCheck0.Location = New System.Drawing.Point(10, 18)
        Me.InterpolateCheck0.Name = ResourceLoader.ane(249694)
        Me.InterpolateCheck0.Size = New System.Drawing.Size(202, 17)
        Me.InterpolateCheck0.TabIndex = 0
        Me.InterpolateCheck0.Text = ResourceLoader.ane(249725)
        Me.InterpolateCheck0.UseVisualStyleBackColor = True
        '
        'SelectedOnlyCheck
        '
        Me.SelectedOnlyCheck.Location = New System.Drawing.Point(16, 160)
        Me.SelectedOnlyCheck.Name = ResourceLoader.ane(249804)
        Me.SelectedOnlyCheck.Size = New System.Drawing.Size(264, 34)
        Me.SelectedOnlyCheck.TabIndex = 1
        Me.SelectedOnlyCheck.Text = ResourceLoader.ane(249827)
        Me.SelectedOnlyCheck.UseVisualStyleBackColor = True
        '
        'StartOptionGroup
        '
        Me.StartOptionGroup.Controls.Add(Me.StartFromFirstRadio)
        Me.StartOptionGroup.Controls.Add(Me.StartFromLastRadio)
        Me.StartOptionGroup.Location = New System.Drawing.Point(7, 13)
        Me.StartOptionGroup.Name = ResourceLoader.ane(134238)
        Me.StartOptionGroup.Size = New System.Drawing.Size(273, 54)
        Me.StartOptionGroup.TabIndex = 0
        Me.StartOptionGroup.TabStop = False
        Me.StartOptionGroup.Text = ResourceLoader.ane(249995)
        '
        'StartFromFirstRadio
        '
        Me.StartFromFirstRadio.AutoSize = True
        Me.StartFromFirstRadio.Location = New System.Drawing.Point(9, 33)
        Me.StartFromFirstRadio.Name = ResourceLoader.ane(250096)
        Me.StartFromFirstRadio.Size = New System.Drawing.Size(177, 17)
        Me.StartFromFirstRadio.TabIndex = 29
        Me.StartFromFirstRadio.TabStop = True
        Me.StartFromFirstRadio.Text = ResourceLoader.ane(250113)
        Me.StartFromFirstRadio.UseVisualStyleBackColor = True
        '
        'StartFromLastRadio
        '
        Me.StartFromLastRadio.AutoSize = True
        Me.StartFromLastRadio.Checked = True
        Me.StartFromLastRadio.Location = New System.Drawing.Point(9, 14)
        Me.StartFromLastRadio.Name = ResourceLoader.ane(250180)
        Me.StartFromLastRadio.Size = New System.Drawing.Size(215, 17)
        Me.StartFromLastRadio.TabIndex = 28
        Me.StartFromLastRadio.TabStop = True
        Me.StartFromLastRadio.Text = ResourceLoader.ane(250197)
        Me.StartFromLastRadio.UseVisualStyleBackColor = True
        '
        'CalibrateRoutesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = ResourceLoader.ane(250276)
        Me.Text = ResourceLoader.ane(250319)
        Me.MainWizard.ResumeLayout(False)
        Me.SourcePage.ResumeLayout(False)
        Me.SourcePage.PerformLayout()
        Me.SRefGroup.ResumeLayout(False)
        Me.SRefGroup.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.MeasureGroup.ResumeLayout(False)
        Me.MeasureGroup.PerformLayout()
        Me.ToleranceGroup.ResumeLayout(False)
        Me.ToleranceGroup.PerformLayout()
        Me.TolerancePage.ResumeLayout(False)
        Me.InterpolateGroup.ResumeLayout(False)
        Me.InterpolateGroup.PerformLayout()
        Me.StartOptionGroup.ResumeLayout(False)
        Me.StartOptionGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents SourcePage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents LayerLabel As System.Windows.Forms.Label
    Public WithEvents SourceLabel As System.Windows.Forms.Label
    Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
    Public WithEvents IdFieldLabel As System.Windows.Forms.Label
    Friend WithEvents TolerancePage As NorlaTro.WizardPage
    Friend WithEvents SRefGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SRefButton As System.Windows.Forms.Button
    Friend WithEvents SRefLabel As System.Windows.Forms.Label
    Public WithEvents MeasureCombo As System.Windows.Forms.ComboBox
    Public WithEvents cmbPointId As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents RouteLayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SelectedOnlyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents StartOptionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StartFromFirstRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StartFromLastRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ToleranceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents DistanceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InterpolateGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InterpolateCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents InterpolateCheck1 As System.Windows.Forms.CheckBox
    Friend WithEvents InterpolateCheck0 As System.Windows.Forms.CheckBox
    Friend WithEvents MeasureGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NoMeasureRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UseMeasureRadio As System.Windows.Forms.RadioButton
End Class
End Namespace
