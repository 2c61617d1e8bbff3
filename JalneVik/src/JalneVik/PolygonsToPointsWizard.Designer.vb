Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolygonsToPointsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolygonsToPointsWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.ZmCheck = New System.Windows.Forms.CheckBox
        Me.PositionCheck = New System.Windows.Forms.CheckBox
        Me.DuplicatesCheck = New System.Windows.Forms.CheckBox
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.CentersInRadio = New System.Windows.Forms.RadioButton
        Me.CentersRadio = New System.Windows.Forms.RadioButton
        Me.LabelsRadio = New System.Windows.Forms.RadioButton
        Me.VerticesRadio = New System.Windows.Forms.RadioButton
        Me.DeepestRadio = New System.Windows.Forms.RadioButton
        Me.WizardControl.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.FirstPage)
        Me.WizardControl.Controls.Add(Me.SecondPage)
        Me.WizardControl.HelpTitle = "Data"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "WizardControl"
        Me.WizardControl.Pages.Add(Me.FirstPage)
        Me.WizardControl.Pages.Add(Me.SecondPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "Note that fields populated are those indirectly used by the wizard. There may be " & _
            "other fields, maybe required by desktop."
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "FirstPage"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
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
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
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
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Output Shape:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Input Polygon Shape or Layer: "
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.ZmCheck)
        Me.SecondPage.Controls.Add(Me.PositionCheck)
        Me.SecondPage.Controls.Add(Me.DuplicatesCheck)
        Me.SecondPage.Controls.Add(Me.OptionsGroup)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = "Note that fields populated are those indirectly used by the wizard. There may be " & _
            "other fields, maybe required by desktop."
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "SecondPage"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'ZmCheck
        '
        Me.ZmCheck.AutoSize = True
        Me.ZmCheck.Location = New System.Drawing.Point(9, 164)
        Me.ZmCheck.Name = "ZmCheck"
        Me.ZmCheck.Size = New System.Drawing.Size(93, 17)
        Me.ZmCheck.TabIndex = 5
        Me.ZmCheck.Text = "Add Z coordinate value (if 3D geometry)"
        Me.ZmCheck.UseVisualStyleBackColor = True
        Me.ZmCheck.Visible = False
        '
        'PositionCheck
        '
        Me.PositionCheck.AutoSize = True
        Me.PositionCheck.Location = New System.Drawing.Point(9, 131)
        Me.PositionCheck.Name = "PositionCheck"
        Me.PositionCheck.Size = New System.Drawing.Size(222, 17)
        Me.PositionCheck.TabIndex = 4
        Me.PositionCheck.Text = "Add POS field"
        Me.PositionCheck.UseVisualStyleBackColor = True
        '
        'DuplicatesCheck
        '
        Me.DuplicatesCheck.AutoSize = True
        Me.DuplicatesCheck.Location = New System.Drawing.Point(9, 97)
        Me.DuplicatesCheck.Name = "DuplicatesCheck"
        Me.DuplicatesCheck.Size = New System.Drawing.Size(149, 17)
        Me.DuplicatesCheck.TabIndex = 3
        Me.DuplicatesCheck.Text = "Treat as Multipart Features"
        Me.DuplicatesCheck.UseVisualStyleBackColor = True
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.DeepestRadio)
        Me.OptionsGroup.Controls.Add(Me.CentersInRadio)
        Me.OptionsGroup.Controls.Add(Me.CentersRadio)
        Me.OptionsGroup.Controls.Add(Me.LabelsRadio)
        Me.OptionsGroup.Controls.Add(Me.VerticesRadio)
        Me.OptionsGroup.Location = New System.Drawing.Point(3, 9)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(276, 70)
        Me.OptionsGroup.TabIndex = 0
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Type of Point Output"
        '
        'CentersInRadio
        '
        Me.CentersInRadio.AutoSize = True
        Me.CentersInRadio.Location = New System.Drawing.Point(46, 47)
        Me.CentersInRadio.Name = "CentersInRadio"
        Me.CentersInRadio.Size = New System.Drawing.Size(73, 17)
        Me.CentersInRadio.TabIndex = 3
        Me.CentersInRadio.Text = "All vertices"
        Me.CentersInRadio.UseVisualStyleBackColor = True
        '
        'CentersRadio
        '
        Me.CentersRadio.AutoSize = True
        Me.CentersRadio.Location = New System.Drawing.Point(209, 19)
        Me.CentersRadio.Name = "CentersRadio"
        Me.CentersRadio.Size = New System.Drawing.Size(61, 17)
        Me.CentersRadio.TabIndex = 2
        Me.CentersRadio.Text = "Centers"
        Me.CentersRadio.UseVisualStyleBackColor = True
        '
        'LabelsRadio
        '
        Me.LabelsRadio.AutoSize = True
        Me.LabelsRadio.Location = New System.Drawing.Point(112, 19)
        Me.LabelsRadio.Name = "LabelsRadio"
        Me.LabelsRadio.Size = New System.Drawing.Size(56, 17)
        Me.LabelsRadio.TabIndex = 1
        Me.LabelsRadio.Text = "Labels"
        Me.LabelsRadio.UseVisualStyleBackColor = True
        '
        'VerticesRadio
        '
        Me.VerticesRadio.AutoSize = True
        Me.VerticesRadio.Checked = True
        Me.VerticesRadio.Location = New System.Drawing.Point(6, 19)
        Me.VerticesRadio.Name = "VerticesRadio"
        Me.VerticesRadio.Size = New System.Drawing.Size(63, 17)
        Me.VerticesRadio.TabIndex = 0
        Me.VerticesRadio.TabStop = True
        Me.VerticesRadio.Text = "In Shape"
        Me.VerticesRadio.UseVisualStyleBackColor = True
        '
        'DeepestRadio
        '
        Me.DeepestRadio.AutoSize = True
        Me.DeepestRadio.Location = New System.Drawing.Point(155, 47)
        Me.DeepestRadio.Name = "DeepestRadio"
        Me.DeepestRadio.Size = New System.Drawing.Size(92, 17)
        Me.DeepestRadio.TabIndex = 4
        Me.DeepestRadio.Text = "Deepest point"
        Me.DeepestRadio.UseVisualStyleBackColor = True
        '
        'PolygonsToPointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PolygonsToPointsWizard"
        Me.Text = "Polygons To Points"
        Me.WizardControl.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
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
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CentersRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LabelsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents VerticesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DuplicatesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CentersInRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PositionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ZmCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DeepestRadio As System.Windows.Forms.RadioButton
End Class
End Namespace
