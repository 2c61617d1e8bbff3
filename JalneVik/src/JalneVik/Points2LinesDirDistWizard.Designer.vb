Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Points2LinesDirDistWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Points2LinesDirDistWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmbDist = New System.Windows.Forms.ComboBox
        Me.cmbDir = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.labS2 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.SecondPage = New NorlaTro.WizardPage
        Me.labDirType = New System.Windows.Forms.Label
        Me.OpType3 = New System.Windows.Forms.RadioButton
        Me.OpType2 = New System.Windows.Forms.RadioButton
        Me.OpType1 = New System.Windows.Forms.RadioButton
        Me.OpType0 = New System.Windows.Forms.RadioButton
        Me.DirUnitsGroup = New System.Windows.Forms.GroupBox
        Me.OpUnit4 = New System.Windows.Forms.RadioButton
        Me.OpUnit3 = New System.Windows.Forms.RadioButton
        Me.OpUnit2 = New System.Windows.Forms.RadioButton
        Me.OpUnit1 = New System.Windows.Forms.RadioButton
        Me.OpUnit0 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.WizardControl.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.DirUnitsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.FirstPage)
        Me.WizardControl.Controls.Add(Me.SecondPage)
        Me.WizardControl.HelpTitle = "Create Lines Wizard"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.FirstPage)
        Me.WizardControl.Pages.Add(Me.SecondPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmbDist)
        Me.FirstPage.Controls.Add(Me.cmbDir)
        Me.FirstPage.Controls.Add(Me.labS3)
        Me.FirstPage.Controls.Add(Me.labS2)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "Your ArcMap data frame needs to closest point pair layer with both X and Y cartes" & _
            "ian coordinates in it to use this wizard."
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmbDist
        '
        Me.cmbDist.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDist.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDist.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDist.Location = New System.Drawing.Point(108, 162)
        Me.cmbDist.Name = "cmbDist"
        Me.cmbDist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDist.Size = New System.Drawing.Size(161, 22)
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
        Me.cmbDir.Location = New System.Drawing.Point(108, 124)
        Me.cmbDir.Name = "cmbDir"
        Me.cmbDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDir.Size = New System.Drawing.Size(161, 22)
        Me.cmbDir.TabIndex = 22
        Me.cmbDir.Visible = False
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 165)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(87, 17)
        Me.labS3.TabIndex = 21
        Me.labS3.Text = "Distance Type"
        Me.labS3.Visible = False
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
        Me.labS2.Size = New System.Drawing.Size(87, 17)
        Me.labS2.TabIndex = 20
        Me.labS2.Text = "Direction Type"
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
        Me.labS1.Text = "Select your originating layer and add input"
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
        Me.labS0.Text = "Select your input layer:"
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
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.labDirType)
        Me.SecondPage.Controls.Add(Me.OpType3)
        Me.SecondPage.Controls.Add(Me.OpType2)
        Me.SecondPage.Controls.Add(Me.OpType1)
        Me.SecondPage.Controls.Add(Me.OpType0)
        Me.SecondPage.Controls.Add(Me.DirUnitsGroup)
        Me.SecondPage.Controls.Add(Me.Label2)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = "Set options you wish."
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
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
        Me.labDirType.Text = "Polar"
        '
        'OpType3
        '
        Me.OpType3.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpType3.Image = CType(resources.GetObject("opType3.Image"), System.Drawing.Image)
        Me.OpType3.Location = New System.Drawing.Point(213, 43)
        Me.OpType3.Name = "opType3"
        Me.OpType3.Size = New System.Drawing.Size(70, 70)
        Me.OpType3.TabIndex = 43
        Me.OpType3.Tag = "Cardinal With Sign"
        Me.OpType3.UseVisualStyleBackColor = True
        '
        'OpType2
        '
        Me.OpType2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpType2.Image = CType(resources.GetObject("opType2.Image"), System.Drawing.Image)
        Me.OpType2.Location = New System.Drawing.Point(143, 43)
        Me.OpType2.Name = "opType2"
        Me.OpType2.Size = New System.Drawing.Size(70, 70)
        Me.OpType2.TabIndex = 42
        Me.OpType2.Tag = "Azimuth"
        Me.OpType2.UseVisualStyleBackColor = True
        '
        'OpType1
        '
        Me.OpType1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpType1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OpType1.Image = CType(resources.GetObject("opType1.Image"), System.Drawing.Image)
        Me.OpType1.Location = New System.Drawing.Point(73, 43)
        Me.OpType1.Name = "opType1"
        Me.OpType1.Size = New System.Drawing.Size(70, 70)
        Me.OpType1.TabIndex = 41
        Me.OpType1.Tag = "Grid"
        Me.OpType1.UseVisualStyleBackColor = True
        '
        'OpType0
        '
        Me.OpType0.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpType0.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OpType0.Checked = True
        Me.OpType0.Image = CType(resources.GetObject("opType0.Image"), System.Drawing.Image)
        Me.OpType0.Location = New System.Drawing.Point(3, 43)
        Me.OpType0.Name = "opType0"
        Me.OpType0.Size = New System.Drawing.Size(70, 70)
        Me.OpType0.TabIndex = 40
        Me.OpType0.TabStop = True
        Me.OpType0.Tag = "Polar"
        Me.OpType0.UseVisualStyleBackColor = True
        '
        'DirUnitsGroup
        '
        Me.DirUnitsGroup.Controls.Add(Me.OpUnit4)
        Me.DirUnitsGroup.Controls.Add(Me.OpUnit3)
        Me.DirUnitsGroup.Controls.Add(Me.OpUnit2)
        Me.DirUnitsGroup.Controls.Add(Me.OpUnit1)
        Me.DirUnitsGroup.Controls.Add(Me.OpUnit0)
        Me.DirUnitsGroup.Location = New System.Drawing.Point(7, 136)
        Me.DirUnitsGroup.Name = "fraDirUnits"
        Me.DirUnitsGroup.Size = New System.Drawing.Size(273, 48)
        Me.DirUnitsGroup.TabIndex = 39
        Me.DirUnitsGroup.TabStop = False
        Me.DirUnitsGroup.Text = "Direction Units"
        '
        'OpUnit4
        '
        Me.OpUnit4.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpUnit4.Location = New System.Drawing.Point(221, 19)
        Me.OpUnit4.Name = "opUnit4"
        Me.OpUnit4.Size = New System.Drawing.Size(46, 20)
        Me.OpUnit4.TabIndex = 4
        Me.OpUnit4.Text = "GONS"
        Me.OpUnit4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OpUnit4.UseVisualStyleBackColor = True
        '
        'OpUnit3
        '
        Me.OpUnit3.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpUnit3.Location = New System.Drawing.Point(167, 19)
        Me.OpUnit3.Name = "opUnit3"
        Me.OpUnit3.Size = New System.Drawing.Size(46, 20)
        Me.OpUnit3.TabIndex = 3
        Me.OpUnit3.Text = "MILS"
        Me.OpUnit3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OpUnit3.UseVisualStyleBackColor = True
        '
        'OpUnit2
        '
        Me.OpUnit2.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpUnit2.Location = New System.Drawing.Point(113, 19)
        Me.OpUnit2.Name = "opUnit2"
        Me.OpUnit2.Size = New System.Drawing.Size(46, 20)
        Me.OpUnit2.TabIndex = 2
        Me.OpUnit2.Text = "RAD"
        Me.OpUnit2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OpUnit2.UseVisualStyleBackColor = True
        '
        'OpUnit1
        '
        Me.OpUnit1.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpUnit1.Location = New System.Drawing.Point(59, 19)
        Me.OpUnit1.Name = "opUnit1"
        Me.OpUnit1.Size = New System.Drawing.Size(46, 20)
        Me.OpUnit1.TabIndex = 1
        Me.OpUnit1.Text = "GRAD"
        Me.OpUnit1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OpUnit1.UseVisualStyleBackColor = True
        '
        'OpUnit0
        '
        Me.OpUnit0.Appearance = System.Windows.Forms.Appearance.Button
        Me.OpUnit0.Checked = True
        Me.OpUnit0.Location = New System.Drawing.Point(5, 19)
        Me.OpUnit0.Name = "opUnit0"
        Me.OpUnit0.Size = New System.Drawing.Size(46, 20)
        Me.OpUnit0.TabIndex = 0
        Me.OpUnit0.TabStop = True
        Me.OpUnit0.Text = "DEG"
        Me.OpUnit0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OpUnit0.UseVisualStyleBackColor = True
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
        Me.Label2.Text = "Direction Format"
        '
        'Points2LinesDirDistWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "Points2LinesDirDistWizard"
        Me.Text = "Points to Line New Wizard"
        Me.WizardControl.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.DirUnitsGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DirUnitsGroup As System.Windows.Forms.GroupBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents OpType3 As System.Windows.Forms.RadioButton
    Friend WithEvents OpType2 As System.Windows.Forms.RadioButton
    Friend WithEvents OpType1 As System.Windows.Forms.RadioButton
    Friend WithEvents OpType0 As System.Windows.Forms.RadioButton
    Public WithEvents labDirType As System.Windows.Forms.Label
    Friend WithEvents OpUnit4 As System.Windows.Forms.RadioButton
    Friend WithEvents OpUnit3 As System.Windows.Forms.RadioButton
    Friend WithEvents OpUnit2 As System.Windows.Forms.RadioButton
    Friend WithEvents OpUnit1 As System.Windows.Forms.RadioButton
    Friend WithEvents OpUnit0 As System.Windows.Forms.RadioButton
    Public WithEvents cmbDist As System.Windows.Forms.ComboBox
    Public WithEvents cmbDir As System.Windows.Forms.ComboBox
    Public WithEvents labS3 As System.Windows.Forms.Label
End Class
End Namespace
