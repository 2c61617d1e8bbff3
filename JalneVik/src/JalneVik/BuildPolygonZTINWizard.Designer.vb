Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildPolygonZTINWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BuildPolygonZTINWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.FieldPage = New NorlaTro.WizardPage
        Me.cmbZ = New System.Windows.Forms.ComboBox
        Me.labZ = New System.Windows.Forms.Label
        Me.HillGroupBox = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.AltitudeTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.AzimuthTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.FieldPage.SuspendLayout()
        Me.HillGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.Controls.Add(Me.FieldPage)
        Me.MainWizard.HelpTitle = "Tr"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Pages.Add(Me.FieldPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = False
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.cmbLay)
        Me.ResultPage.Controls.Add(Me.labS1)
        Me.ResultPage.Controls.Add(Me.labS0)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = "Tr"
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "WizardPage1"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(241, 139)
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
        Me.txtResult.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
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
        Me.cmbLay.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Save result in:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select a multipatch layer:"
        '
        'FieldPage
        '
        Me.FieldPage.BackEnabled = True
        Me.FieldPage.Controls.Add(Me.cmbZ)
        Me.FieldPage.Controls.Add(Me.labZ)
        Me.FieldPage.Controls.Add(Me.HillGroupBox)
        Me.FieldPage.FinishEnabled = False
        Me.FieldPage.HelpText = "Tr"
        Me.FieldPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldPage.Name = "WizardPage2"
        Me.FieldPage.NextEnabled = False
        Me.FieldPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldPage.TabIndex = 22
        Me.FieldPage.TabStop = False
        '
        'cmbZ
        '
        Me.cmbZ.BackColor = System.Drawing.SystemColors.Window
        Me.cmbZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZ.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbZ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbZ.Location = New System.Drawing.Point(15, 50)
        Me.cmbZ.Name = "cmbZ"
        Me.cmbZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbZ.Size = New System.Drawing.Size(220, 22)
        Me.cmbZ.TabIndex = 35
        '
        'labZ
        '
        Me.labZ.BackColor = System.Drawing.SystemColors.Control
        Me.labZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.labZ.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labZ.Location = New System.Drawing.Point(15, 25)
        Me.labZ.Name = "labZ"
        Me.labZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labZ.Size = New System.Drawing.Size(143, 16)
        Me.labZ.TabIndex = 34
        Me.labZ.Text = "Z value to interpolate"
        '
        'HillGroupBox
        '
        Me.HillGroupBox.Controls.Add(Me.Label4)
        Me.HillGroupBox.Controls.Add(Me.Label2)
        Me.HillGroupBox.Controls.Add(Me.AltitudeTextBox)
        Me.HillGroupBox.Controls.Add(Me.Label1)
        Me.HillGroupBox.Controls.Add(Me.AzimuthTextBox)
        Me.HillGroupBox.Controls.Add(Me.Label3)
        Me.HillGroupBox.Location = New System.Drawing.Point(6, 93)
        Me.HillGroupBox.Name = "fraHill"
        Me.HillGroupBox.Size = New System.Drawing.Size(273, 91)
        Me.HillGroupBox.TabIndex = 33
        Me.HillGroupBox.TabStop = False
        Me.HillGroupBox.Text = "For Optional Hillshade Rendering:"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(208, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(53, 20)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "degrees"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(208, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(53, 20)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "degrees"
        '
        'AltitudeTextBox
        '
        Me.AltitudeTextBox.AcceptsReturn = True
        Me.AltitudeTextBox.Location = New System.Drawing.Point(119, 61)
        Me.AltitudeTextBox.Name = "txtAltitude"
        Me.AltitudeTextBox.Size = New System.Drawing.Size(83, 20)
        Me.AltitudeTextBox.TabIndex = 36
        Me.AltitudeTextBox.Text = "45"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(101, 20)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "light source alt"
        '
        'AzimuthTextBox
        '
        Me.AzimuthTextBox.Location = New System.Drawing.Point(119, 22)
        Me.AzimuthTextBox.Name = "txtAzimuth"
        Me.AzimuthTextBox.Size = New System.Drawing.Size(83, 20)
        Me.AzimuthTextBox.TabIndex = 33
        Me.AzimuthTextBox.Text = "315"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(101, 20)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "light source azi"
        '
        'BuildPolygonZTINWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "BuildPolygonZTINWizard"
        Me.Text = "Build a TIN based on polygon layer"
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.FieldPage.ResumeLayout(False)
        Me.HillGroupBox.ResumeLayout(False)
        Me.HillGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents FieldPage As NorlaTro.WizardPage
    Public WithEvents cmbZ As System.Windows.Forms.ComboBox
    Public WithEvents labZ As System.Windows.Forms.Label
    Friend WithEvents HillGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AltitudeTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AzimuthTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
