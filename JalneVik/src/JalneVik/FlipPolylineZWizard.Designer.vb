Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlipPolylineZWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FlipPolylineZWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.DetailPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.DirectionGroup = New System.Windows.Forms.GroupBox
        Me.DownRadio = New System.Windows.Forms.RadioButton
        Me.UpRadio = New System.Windows.Forms.RadioButton
        Me.MainWizard.SuspendLayout()
        Me.DetailPage.SuspendLayout()
        Me.DirectionGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.DetailPage)
        Me.MainWizard.HelpTitle = App.ResourceLoader.GetString(12370)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = App.ResourceLoader.GetString(202133)
        Me.MainWizard.Pages.Add(Me.DetailPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'DetailPage
        '
        Me.DetailPage.BackEnabled = True
        Me.DetailPage.Controls.Add(Me.DirectionGroup)
        Me.DetailPage.Controls.Add(Me.cmdResultShape)
        Me.DetailPage.Controls.Add(Me.txtResult)
        Me.DetailPage.Controls.Add(Me.cmbLay)
        Me.DetailPage.Controls.Add(Me.labS1)
        Me.DetailPage.Controls.Add(Me.labS0)
        Me.DetailPage.FinishEnabled = False
        Me.DetailPage.HelpText = App.ResourceLoader.GetString(20012)
        Me.DetailPage.Location = New System.Drawing.Point(0, 50)
        Me.DetailPage.Name = App.ResourceLoader.GetString(202320)
        Me.DetailPage.NextEnabled = False
        Me.DetailPage.Size = New System.Drawing.Size(285, 200)
        Me.DetailPage.TabIndex = 21
        Me.DetailPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.GetString(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 103)
        Me.cmdResultShape.Name = App.ResourceLoader.GetString(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 103)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = App.ResourceLoader.GetString(137257)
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
        Me.cmbLay.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 45)
        Me.cmbLay.Name = App.ResourceLoader.GetString(202699)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 83)
        Me.labS1.Name = App.ResourceLoader.GetString(202639)
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = App.ResourceLoader.GetString(204739)
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = App.ResourceLoader.GetString(202712)
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = App.ResourceLoader.GetString(211551)
        '
        'DirectionGroup
        '
        Me.DirectionGroup.Controls.Add(Me.UpRadio)
        Me.DirectionGroup.Controls.Add(Me.DownRadio)
        Me.DirectionGroup.Location = New System.Drawing.Point(18, 145)
        Me.DirectionGroup.Name = App.ResourceLoader.GetString(293870)
        Me.DirectionGroup.Size = New System.Drawing.Size(251, 49)
        Me.DirectionGroup.TabIndex = 20
        Me.DirectionGroup.TabStop = False
        Me.DirectionGroup.Text = App.ResourceLoader.GetString(293883)
        Me.DirectionGroup.Visible = False
        '
        'DownRadio
        '
        Me.DownRadio.AutoSize = True
        Me.DownRadio.Checked = True
        Me.DownRadio.Location = New System.Drawing.Point(6, 19)
        Me.DownRadio.Name = App.ResourceLoader.GetString(293918)
        Me.DownRadio.Size = New System.Drawing.Size(83, 17)
        Me.DownRadio.TabIndex = 0
        Me.DownRadio.TabStop = True
        Me.DownRadio.Text = App.ResourceLoader.GetString(59934)
        Me.DownRadio.UseVisualStyleBackColor = True
        '
        'UpRadio
        '
        Me.UpRadio.AutoSize = True
        Me.UpRadio.Location = New System.Drawing.Point(134, 19)
        Me.UpRadio.Name = App.ResourceLoader.GetString(293931)
        Me.UpRadio.Size = New System.Drawing.Size(69, 17)
        Me.UpRadio.TabIndex = 1
        Me.UpRadio.TabStop = True
        Me.UpRadio.Text = App.ResourceLoader.GetString(59955)
        Me.UpRadio.UseVisualStyleBackColor = True
        '
        'FlipPolylineZWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = App.ResourceLoader.GetString(293940)
        Me.Text = App.ResourceLoader.GetString(219138)
        Me.MainWizard.ResumeLayout(False)
        Me.DetailPage.ResumeLayout(False)
        Me.DetailPage.PerformLayout()
        Me.DirectionGroup.ResumeLayout(False)
        Me.DirectionGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents DetailPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents DirectionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UpRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DownRadio As System.Windows.Forms.RadioButton
End Class
End Namespace
