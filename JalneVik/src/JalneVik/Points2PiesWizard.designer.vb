Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Points2PiesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Points2PiesWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.LayerPage = New NorlaTro.WizardPage()
        Me.AngleComboBox = New System.Windows.Forms.ComboBox()
        Me.Step4Label = New System.Windows.Forms.Label()
        Me.cmbDist = New System.Windows.Forms.ComboBox()
        Me.cmbDir = New System.Windows.Forms.ComboBox()
        Me.Step3Label = New System.Windows.Forms.Label()
        Me.Step2Label = New System.Windows.Forms.Label()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.LayerComboBox = New System.Windows.Forms.ComboBox()
        Me.Step1Label = New System.Windows.Forms.Label()
        Me.Step0Label = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.DirectionPage = New NorlaTro.WizardPage()
        Me.labDirType = New System.Windows.Forms.Label()
        Me.DirectionTypeRadio3 = New System.Windows.Forms.RadioButton()
        Me.DirectionTypeRadio2 = New System.Windows.Forms.RadioButton()
        Me.DirectionTypeRadio1 = New System.Windows.Forms.RadioButton()
        Me.DirectionTypeRadio0 = New System.Windows.Forms.RadioButton()
        Me.DirectionUnitsGroup = New System.Windows.Forms.GroupBox()
        Me.UnitRadio4 = New System.Windows.Forms.RadioButton()
        Me.UnitRadio3 = New System.Windows.Forms.RadioButton()
        Me.UnitRadio2 = New System.Windows.Forms.RadioButton()
        Me.UnitRadio1 = New System.Windows.Forms.RadioButton()
        Me.UnitRadio0 = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.DirectionPage.SuspendLayout()
        Me.DirectionUnitsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.DirectionPage)
        Me.MainWizard.HelpTitle = "Desglose por coronas"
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
        Me.LayerPage.Controls.Add(Me.AngleComboBox)
        Me.LayerPage.Controls.Add(Me.Step4Label)
        Me.LayerPage.Controls.Add(Me.cmbDist)
        Me.LayerPage.Controls.Add(Me.cmbDir)
        Me.LayerPage.Controls.Add(Me.Step3Label)
        Me.LayerPage.Controls.Add(Me.Step2Label)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.LayerComboBox)
        Me.LayerPage.Controls.Add(Me.Step1Label)
        Me.LayerPage.Controls.Add(Me.Step0Label)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "Crea un mapa de coropletas"
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'AngleComboBox
        '
        Me.AngleComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.AngleComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.AngleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AngleComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AngleComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AngleComboBox.Location = New System.Drawing.Point(126, 170)
        Me.AngleComboBox.Name = "cmbAng"
        Me.AngleComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AngleComboBox.Size = New System.Drawing.Size(143, 22)
        Me.AngleComboBox.TabIndex = 25
        Me.AngleComboBox.Visible = False
        '
        'Step4Label
        '
        Me.Step4Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step4Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step4Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step4Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step4Label.Location = New System.Drawing.Point(15, 174)
        Me.Step4Label.Name = "labS4"
        Me.Step4Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step4Label.Size = New System.Drawing.Size(109, 17)
        Me.Step4Label.TabIndex = 24
        Me.Step4Label.Text = "Ángulo 360º:"
        Me.Step4Label.Visible = False
        '
        'cmbDist
        '
        Me.cmbDist.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDist.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDist.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDist.Location = New System.Drawing.Point(126, 142)
        Me.cmbDist.Name = "cmbDist"
        Me.cmbDist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDist.Size = New System.Drawing.Size(143, 22)
        Me.cmbDist.TabIndex = 23
        Me.cmbDist.Visible = False
        '
        'cmbDir
        '
        Me.cmbDir.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDir.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDir.Location = New System.Drawing.Point(126, 112)
        Me.cmbDir.Name = "cmbDir"
        Me.cmbDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDir.Size = New System.Drawing.Size(143, 22)
        Me.cmbDir.TabIndex = 22
        Me.cmbDir.Visible = False
        '
        'Step3Label
        '
        Me.Step3Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step3Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step3Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step3Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step3Label.Location = New System.Drawing.Point(15, 145)
        Me.Step3Label.Name = "labS3"
        Me.Step3Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step3Label.Size = New System.Drawing.Size(87, 17)
        Me.Step3Label.TabIndex = 21
        Me.Step3Label.Text = "Distancia:"
        Me.Step3Label.Visible = False
        '
        'Step2Label
        '
        Me.Step2Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step2Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step2Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step2Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step2Label.Location = New System.Drawing.Point(15, 115)
        Me.Step2Label.Name = "labS2"
        Me.Step2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step2Label.Size = New System.Drawing.Size(87, 17)
        Me.Step2Label.TabIndex = 20
        Me.Step2Label.Text = "Dirección:"
        Me.Step2Label.Visible = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 76)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(217, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(18, 27)
        Me.LayerComboBox.Name = "cmbLay"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(251, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'Step1Label
        '
        Me.Step1Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step1Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step1Label.Location = New System.Drawing.Point(15, 58)
        Me.Step1Label.Name = "labS1"
        Me.Step1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step1Label.Size = New System.Drawing.Size(254, 17)
        Me.Step1Label.TabIndex = 16
        Me.Step1Label.Text = "Archivo de puntos:"
        Me.Step1Label.Visible = False
        '
        'Step0Label
        '
        Me.Step0Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step0Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step0Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step0Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step0Label.Location = New System.Drawing.Point(15, 11)
        Me.Step0Label.Name = "labS0"
        Me.Step0Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step0Label.Size = New System.Drawing.Size(177, 17)
        Me.Step0Label.TabIndex = 15
        Me.Step0Label.Text = "Tabla de puntos (capa activa):"
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 76)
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
        Me.DirectionPage.Controls.Add(Me.labDirType)
        Me.DirectionPage.Controls.Add(Me.DirectionTypeRadio3)
        Me.DirectionPage.Controls.Add(Me.DirectionTypeRadio2)
        Me.DirectionPage.Controls.Add(Me.DirectionTypeRadio1)
        Me.DirectionPage.Controls.Add(Me.DirectionTypeRadio0)
        Me.DirectionPage.Controls.Add(Me.DirectionUnitsGroup)
        Me.DirectionPage.Controls.Add(Me.Label2)
        Me.DirectionPage.FinishEnabled = True
        Me.DirectionPage.HelpText = "Establecer las unidades..."
        Me.DirectionPage.Location = New System.Drawing.Point(0, 50)
        Me.DirectionPage.Name = "WizardPage2"
        Me.DirectionPage.NextEnabled = False
        Me.DirectionPage.Size = New System.Drawing.Size(285, 200)
        Me.DirectionPage.TabIndex = 22
        Me.DirectionPage.TabStop = False
        '
        'labDirType
        '
        Me.labDirType.BackColor = System.Drawing.SystemColors.Control
        Me.labDirType.Cursor = System.Windows.Forms.Cursors.Default
        Me.labDirType.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDirType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labDirType.Location = New System.Drawing.Point(167, 23)
        Me.labDirType.Name = "labDirType"
        Me.labDirType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDirType.Size = New System.Drawing.Size(112, 17)
        Me.labDirType.TabIndex = 44
        Me.labDirType.Text = "No"
        '
        'DirectionTypeRadio3
        '
        Me.DirectionTypeRadio3.Appearance = System.Windows.Forms.Appearance.Button
        Me.DirectionTypeRadio3.Image = CType(resources.GetObject("opType3.Image"), System.Drawing.Image)
        Me.DirectionTypeRadio3.Location = New System.Drawing.Point(213, 43)
        Me.DirectionTypeRadio3.Name = "opType3"
        Me.DirectionTypeRadio3.Size = New System.Drawing.Size(70, 70)
        Me.DirectionTypeRadio3.TabIndex = 43
        Me.DirectionTypeRadio3.Tag = " (90 / Menos)"
        Me.DirectionTypeRadio3.UseVisualStyleBackColor = True
        '
        'DirectionTypeRadio2
        '
        Me.DirectionTypeRadio2.Appearance = System.Windows.Forms.Appearance.Button
        Me.DirectionTypeRadio2.Image = CType(resources.GetObject("opType2.Image"), System.Drawing.Image)
        Me.DirectionTypeRadio2.Location = New System.Drawing.Point(143, 43)
        Me.DirectionTypeRadio2.Name = "opType2"
        Me.DirectionTypeRadio2.Size = New System.Drawing.Size(70, 70)
        Me.DirectionTypeRadio2.TabIndex = 42
        Me.DirectionTypeRadio2.Tag = " (75 / Media)"
        Me.DirectionTypeRadio2.UseVisualStyleBackColor = True
        '
        'DirectionTypeRadio1
        '
        Me.DirectionTypeRadio1.Appearance = System.Windows.Forms.Appearance.Button
        Me.DirectionTypeRadio1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.DirectionTypeRadio1.Image = CType(resources.GetObject("opType1.Image"), System.Drawing.Image)
        Me.DirectionTypeRadio1.Location = New System.Drawing.Point(73, 43)
        Me.DirectionTypeRadio1.Name = "opType1"
        Me.DirectionTypeRadio1.Size = New System.Drawing.Size(70, 70)
        Me.DirectionTypeRadio1.TabIndex = 41
        Me.DirectionTypeRadio1.Tag = " (60 / Media)"
        Me.DirectionTypeRadio1.UseVisualStyleBackColor = True
        '
        'DirectionTypeRadio0
        '
        Me.DirectionTypeRadio0.Appearance = System.Windows.Forms.Appearance.Button
        Me.DirectionTypeRadio0.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.DirectionTypeRadio0.Checked = True
        Me.DirectionTypeRadio0.Image = CType(resources.GetObject("opType0.Image"), System.Drawing.Image)
        Me.DirectionTypeRadio0.Location = New System.Drawing.Point(3, 43)
        Me.DirectionTypeRadio0.Name = "opType0"
        Me.DirectionTypeRadio0.Size = New System.Drawing.Size(70, 70)
        Me.DirectionTypeRadio0.TabIndex = 40
        Me.DirectionTypeRadio0.TabStop = True
        Me.DirectionTypeRadio0.Tag = "No"
        Me.DirectionTypeRadio0.UseVisualStyleBackColor = True
        '
        'DirectionUnitsGroup
        '
        Me.DirectionUnitsGroup.Controls.Add(Me.UnitRadio4)
        Me.DirectionUnitsGroup.Controls.Add(Me.UnitRadio3)
        Me.DirectionUnitsGroup.Controls.Add(Me.UnitRadio2)
        Me.DirectionUnitsGroup.Controls.Add(Me.UnitRadio1)
        Me.DirectionUnitsGroup.Controls.Add(Me.UnitRadio0)
        Me.DirectionUnitsGroup.Location = New System.Drawing.Point(7, 136)
        Me.DirectionUnitsGroup.Name = "fraDirUnits"
        Me.DirectionUnitsGroup.Size = New System.Drawing.Size(273, 48)
        Me.DirectionUnitsGroup.TabIndex = 39
        Me.DirectionUnitsGroup.TabStop = False
        Me.DirectionUnitsGroup.Text = "TWMáximoRMálimoBorderarcRArcTẼtikoRRadial"
        '
        'UnitRadio4
        '
        Me.UnitRadio4.Appearance = System.Windows.Forms.Appearance.Button
        Me.UnitRadio4.Location = New System.Drawing.Point(221, 19)
        Me.UnitRadio4.Name = "opUnit4"
        Me.UnitRadio4.Size = New System.Drawing.Size(46, 20)
        Me.UnitRadio4.TabIndex = 4
        Me.UnitRadio4.Text = "m2"
        Me.UnitRadio4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UnitRadio4.UseVisualStyleBackColor = True
        '
        'UnitRadio3
        '
        Me.UnitRadio3.Appearance = System.Windows.Forms.Appearance.Button
        Me.UnitRadio3.Location = New System.Drawing.Point(167, 19)
        Me.UnitRadio3.Name = "opUnit3"
        Me.UnitRadio3.Size = New System.Drawing.Size(46, 20)
        Me.UnitRadio3.TabIndex = 3
        Me.UnitRadio3.Text = "cm2"
        Me.UnitRadio3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UnitRadio3.UseVisualStyleBackColor = True
        '
        'UnitRadio2
        '
        Me.UnitRadio2.Appearance = System.Windows.Forms.Appearance.Button
        Me.UnitRadio2.Location = New System.Drawing.Point(113, 19)
        Me.UnitRadio2.Name = "opUnit2"
        Me.UnitRadio2.Size = New System.Drawing.Size(46, 20)
        Me.UnitRadio2.TabIndex = 2
        Me.UnitRadio2.Text = "km2"
        Me.UnitRadio2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UnitRadio2.UseVisualStyleBackColor = True
        '
        'UnitRadio1
        '
        Me.UnitRadio1.Appearance = System.Windows.Forms.Appearance.Button
        Me.UnitRadio1.Location = New System.Drawing.Point(59, 19)
        Me.UnitRadio1.Name = "opUnit1"
        Me.UnitRadio1.Size = New System.Drawing.Size(46, 20)
        Me.UnitRadio1.TabIndex = 1
        Me.UnitRadio1.Text = "ha"
        Me.UnitRadio1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UnitRadio1.UseVisualStyleBackColor = True
        '
        'UnitRadio0
        '
        Me.UnitRadio0.Appearance = System.Windows.Forms.Appearance.Button
        Me.UnitRadio0.Checked = True
        Me.UnitRadio0.Location = New System.Drawing.Point(5, 19)
        Me.UnitRadio0.Name = "opUnit0"
        Me.UnitRadio0.Size = New System.Drawing.Size(46, 20)
        Me.UnitRadio0.TabIndex = 0
        Me.UnitRadio0.TabStop = True
        Me.UnitRadio0.Text = "m"
        Me.UnitRadio0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UnitRadio0.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(155, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Sentido horario:"
        '
        'Points2PiesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "Points2PiesWizard"
        Me.Text = "[ETGW 11.9] - Desglose por coronas y sectores"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.DirectionPage.ResumeLayout(False)
        Me.DirectionUnitsGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents DirectionPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DirectionUnitsGroup As System.Windows.Forms.GroupBox
    Public WithEvents Step2Label As System.Windows.Forms.Label
    Friend WithEvents DirectionTypeRadio3 As System.Windows.Forms.RadioButton
    Friend WithEvents DirectionTypeRadio2 As System.Windows.Forms.RadioButton
    Friend WithEvents DirectionTypeRadio1 As System.Windows.Forms.RadioButton
    Friend WithEvents DirectionTypeRadio0 As System.Windows.Forms.RadioButton
    Public WithEvents labDirType As System.Windows.Forms.Label
    Friend WithEvents UnitRadio4 As System.Windows.Forms.RadioButton
    Friend WithEvents UnitRadio3 As System.Windows.Forms.RadioButton
    Friend WithEvents UnitRadio2 As System.Windows.Forms.RadioButton
    Friend WithEvents UnitRadio1 As System.Windows.Forms.RadioButton
    Friend WithEvents UnitRadio0 As System.Windows.Forms.RadioButton
    Public WithEvents cmbDist As System.Windows.Forms.ComboBox
    Public WithEvents cmbDir As System.Windows.Forms.ComboBox
    Public WithEvents Step3Label As System.Windows.Forms.Label
    Public WithEvents AngleComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step4Label As System.Windows.Forms.Label
End Class
End Namespace
