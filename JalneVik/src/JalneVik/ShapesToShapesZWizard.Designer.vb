Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShapesToShapesZWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShapesToShapesZWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.DetailsPage = New NorlaTro.WizardPage
        Me.cmbZ = New System.Windows.Forms.ComboBox
        Me.labZ = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.MatchCheck = New System.Windows.Forms.CheckBox
        Me.MainWizard.SuspendLayout()
        Me.DetailsPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.DetailsPage)
        Me.MainWizard.HelpTitle = App.ResourceLoader.GetText(221603)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = App.ResourceLoader.GetText(202133)
        Me.MainWizard.Pages.Add(Me.DetailsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'DetailsPage
        '
        Me.DetailsPage.BackEnabled = True
        Me.DetailsPage.Controls.Add(Me.MatchCheck)
        Me.DetailsPage.Controls.Add(Me.cmbZ)
        Me.DetailsPage.Controls.Add(Me.labZ)
        Me.DetailsPage.Controls.Add(Me.cmdResultShape)
        Me.DetailsPage.Controls.Add(Me.txtResult)
        Me.DetailsPage.Controls.Add(Me.cmbLay)
        Me.DetailsPage.Controls.Add(Me.labS1)
        Me.DetailsPage.Controls.Add(Me.labS0)
        Me.DetailsPage.FinishEnabled = False
        Me.DetailsPage.HelpText = App.ResourceLoader.GetText(211843)
        Me.DetailsPage.Location = New System.Drawing.Point(0, 50)
        Me.DetailsPage.Name = App.ResourceLoader.GetText(202320)
        Me.DetailsPage.NextEnabled = False
        Me.DetailsPage.Size = New System.Drawing.Size(285, 200)
        Me.DetailsPage.TabIndex = 21
        Me.DetailsPage.TabStop = False
        '
        'cmbZ
        '
        Me.cmbZ.BackColor = System.Drawing.SystemColors.Window
        Me.cmbZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZ.Font = New System.Drawing.Font(App.ResourceLoader.GetText(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbZ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbZ.Location = New System.Drawing.Point(18, 137)
        Me.cmbZ.Name = App.ResourceLoader.GetText(215430)
        Me.cmbZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbZ.Size = New System.Drawing.Size(220, 22)
        Me.cmbZ.TabIndex = 33
        Me.cmbZ.Visible = False
        '
        'labZ
        '
        Me.labZ.BackColor = System.Drawing.SystemColors.Control
        Me.labZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.labZ.Font = New System.Drawing.Font(App.ResourceLoader.GetText(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labZ.Location = New System.Drawing.Point(15, 118)
        Me.labZ.Name = App.ResourceLoader.GetText(215439)
        Me.labZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labZ.Size = New System.Drawing.Size(92, 16)
        Me.labZ.TabIndex = 32
        Me.labZ.Text = App.ResourceLoader.GetText(221640)
        Me.labZ.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.GetText(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.GetText(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 88)
        Me.cmdResultShape.Name = App.ResourceLoader.GetText(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(App.ResourceLoader.GetText(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 88)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = App.ResourceLoader.GetText(137257)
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
        Me.cmbLay.Font = New System.Drawing.Font(App.ResourceLoader.GetText(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 36)
        Me.cmbLay.Name = App.ResourceLoader.GetText(202699)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(App.ResourceLoader.GetText(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 68)
        Me.labS1.Name = App.ResourceLoader.GetText(202639)
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = App.ResourceLoader.GetText(204739)
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(App.ResourceLoader.GetText(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 16)
        Me.labS0.Name = App.ResourceLoader.GetText(202712)
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = App.ResourceLoader.GetText(205854)
        '
        'MatchCheck
        '
        Me.MatchCheck.AutoSize = True
        Me.MatchCheck.Location = New System.Drawing.Point(18, 168)
        Me.MatchCheck.Name = App.ResourceLoader.GetText(212960)
        Me.MatchCheck.Size = New System.Drawing.Size(132, 17)
        Me.MatchCheck.TabIndex = 34
        Me.MatchCheck.Text = App.ResourceLoader.GetText(221675)
        Me.MatchCheck.UseVisualStyleBackColor = True
        Me.MatchCheck.Visible = False
        '
        'ShapesToShapesZWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = App.ResourceLoader.GetText(221720)
        Me.Text = App.ResourceLoader.GetText(221763)
        Me.MainWizard.ResumeLayout(False)
        Me.DetailsPage.ResumeLayout(False)
        Me.DetailsPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents DetailsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbZ As System.Windows.Forms.ComboBox
    Public WithEvents labZ As System.Windows.Forms.Label
    Friend WithEvents MatchCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
