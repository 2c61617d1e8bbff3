Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UngenerateWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UngenerateWizard))
            Me.Wizard = New NorlaTro.Wizard
            Me.FirstPage = New NorlaTro.WizardPage
            Me.cmdResultShape = New System.Windows.Forms.Button
            Me.txtResult = New System.Windows.Forms.TextBox
            Me.cmbLay = New System.Windows.Forms.ComboBox
            Me.labS1 = New System.Windows.Forms.Label
            Me.labS0 = New System.Windows.Forms.Label
            Me.SecondPage = New NorlaTro.WizardPage
            Me.AngleGroupBox = New System.Windows.Forms.GroupBox
            Me.TabRadio = New System.Windows.Forms.RadioButton
            Me.SpaceRadio = New System.Windows.Forms.RadioButton
            Me.CommaRadio = New System.Windows.Forms.RadioButton
            Me.EnvelopeCheck = New System.Windows.Forms.CheckBox
            Me.AttributeCheck = New System.Windows.Forms.CheckBox
            Me.LayerGroupBox = New System.Windows.Forms.GroupBox
            Me.DataRadio = New System.Windows.Forms.RadioButton
            Me.MapRadio = New System.Windows.Forms.RadioButton
            Me.Wizard.SuspendLayout()
            Me.FirstPage.SuspendLayout()
            Me.SecondPage.SuspendLayout()
            Me.AngleGroupBox.SuspendLayout()
            Me.LayerGroupBox.SuspendLayout()
            Me.SuspendLayout()
            '
            'Wizard
            '
            Me.Wizard.Controls.Add(Me.FirstPage)
            Me.Wizard.Controls.Add(Me.SecondPage)
            Me.Wizard.HelpTitle = "ET GeoWizards"
            Me.Wizard.Location = New System.Drawing.Point(12, 12)
            Me.Wizard.MaximumSize = New System.Drawing.Size(460, 290)
            Me.Wizard.MinimumSize = New System.Drawing.Size(460, 290)
            Me.Wizard.Name = "Wizard1"
            Me.Wizard.Pages.Add(Me.FirstPage)
            Me.Wizard.Pages.Add(Me.SecondPage)
            Me.Wizard.Size = New System.Drawing.Size(460, 290)
            Me.Wizard.StartItemIndex = 0
            Me.Wizard.TabIndex = 0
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
            Me.FirstPage.HelpText = ""
            Me.FirstPage.Location = New System.Drawing.Point(0, 50)
            Me.FirstPage.Name = "WizardPage1"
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
            Me.labS1.Text = "Output file name"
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
            Me.labS0.Text = "Point, line or polygon coverage to Excel"
            '
            'SecondPage
            '
            Me.SecondPage.BackEnabled = True
            Me.SecondPage.Controls.Add(Me.AngleGroupBox)
            Me.SecondPage.Controls.Add(Me.EnvelopeCheck)
            Me.SecondPage.Controls.Add(Me.AttributeCheck)
            Me.SecondPage.Controls.Add(Me.LayerGroupBox)
            Me.SecondPage.FinishEnabled = True
            Me.SecondPage.HelpText = ""
            Me.SecondPage.Location = New System.Drawing.Point(0, 50)
            Me.SecondPage.Name = "WizardPage2"
            Me.SecondPage.NextEnabled = False
            Me.SecondPage.Size = New System.Drawing.Size(285, 200)
            Me.SecondPage.TabIndex = 23
            Me.SecondPage.TabStop = False
            '
            'AngleGroupBox
            '
            Me.AngleGroupBox.Controls.Add(Me.TabRadio)
            Me.AngleGroupBox.Controls.Add(Me.SpaceRadio)
            Me.AngleGroupBox.Controls.Add(Me.CommaRadio)
            Me.AngleGroupBox.Location = New System.Drawing.Point(9, 144)
            Me.AngleGroupBox.Name = "fraAng"
            Me.AngleGroupBox.Size = New System.Drawing.Size(270, 50)
            Me.AngleGroupBox.TabIndex = 5
            Me.AngleGroupBox.TabStop = False
            Me.AngleGroupBox.Text = "Field separator:"
            '
            'TabRadio
            '
            Me.TabRadio.AutoSize = True
            Me.TabRadio.Location = New System.Drawing.Point(199, 19)
            Me.TabRadio.Name = "opTab"
            Me.TabRadio.Size = New System.Drawing.Size(44, 17)
            Me.TabRadio.TabIndex = 3
            Me.TabRadio.Text = "Tab"
            Me.TabRadio.UseVisualStyleBackColor = True
            '
            'SpaceRadio
            '
            Me.SpaceRadio.AutoSize = True
            Me.SpaceRadio.Location = New System.Drawing.Point(115, 19)
            Me.SpaceRadio.Name = "opSpace"
            Me.SpaceRadio.Size = New System.Drawing.Size(56, 17)
            Me.SpaceRadio.TabIndex = 2
            Me.SpaceRadio.Text = "Space"
            Me.SpaceRadio.UseVisualStyleBackColor = True
            '
            'CommaRadio
            '
            Me.CommaRadio.AutoSize = True
            Me.CommaRadio.Checked = True
            Me.CommaRadio.Location = New System.Drawing.Point(12, 19)
            Me.CommaRadio.Name = "opComma"
            Me.CommaRadio.Size = New System.Drawing.Size(60, 17)
            Me.CommaRadio.TabIndex = 1
            Me.CommaRadio.TabStop = True
            Me.CommaRadio.Text = "Comma"
            Me.CommaRadio.UseVisualStyleBackColor = True
            '
            'EnvelopeCheck
            '
            Me.EnvelopeCheck.AutoSize = True
            Me.EnvelopeCheck.Location = New System.Drawing.Point(21, 112)
            Me.EnvelopeCheck.Name = "chkEnvelope"
            Me.EnvelopeCheck.Size = New System.Drawing.Size(180, 17)
            Me.EnvelopeCheck.TabIndex = 4
            Me.EnvelopeCheck.Text = "Include polygon bounding box"
            Me.EnvelopeCheck.UseVisualStyleBackColor = True
            '
            'AttributeCheck
            '
            Me.AttributeCheck.AutoSize = True
            Me.AttributeCheck.Location = New System.Drawing.Point(21, 78)
            Me.AttributeCheck.Name = "chkAtt"
            Me.AttributeCheck.Size = New System.Drawing.Size(105, 17)
            Me.AttributeCheck.TabIndex = 3
            Me.AttributeCheck.Text = "Field attributes list"
            Me.AttributeCheck.UseVisualStyleBackColor = True
            '
            'LayerGroupBox
            '
            Me.LayerGroupBox.Controls.Add(Me.DataRadio)
            Me.LayerGroupBox.Controls.Add(Me.MapRadio)
            Me.LayerGroupBox.Location = New System.Drawing.Point(9, 9)
            Me.LayerGroupBox.Name = "GroupBox1"
            Me.LayerGroupBox.Size = New System.Drawing.Size(270, 48)
            Me.LayerGroupBox.TabIndex = 0
            Me.LayerGroupBox.TabStop = False
            Me.LayerGroupBox.Text = "Get coordinates from"
            '
            'DataRadio
            '
            Me.DataRadio.AutoSize = True
            Me.DataRadio.Checked = True
            Me.DataRadio.Location = New System.Drawing.Point(133, 19)
            Me.DataRadio.Name = "opData"
            Me.DataRadio.Size = New System.Drawing.Size(116, 17)
            Me.DataRadio.TabIndex = 1
            Me.DataRadio.TabStop = True
            Me.DataRadio.Text = "Feature geometry"
            Me.DataRadio.UseVisualStyleBackColor = True
            '
            'MapRadio
            '
            Me.MapRadio.AutoSize = True
            Me.MapRadio.Location = New System.Drawing.Point(12, 19)
            Me.MapRadio.Name = "opMap"
            Me.MapRadio.Size = New System.Drawing.Size(83, 17)
            Me.MapRadio.TabIndex = 0
            Me.MapRadio.Text = "Data frame"
            Me.MapRadio.UseVisualStyleBackColor = True
            '
            'UngenerateWizard
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(484, 308)
            Me.Controls.Add(Me.Wizard)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.KeyPreview = True
            Me.Name = "UngenerateWizard"
            Me.Text = "Coverage to Excel"
            Me.Wizard.ResumeLayout(False)
            Me.FirstPage.ResumeLayout(False)
            Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.AngleGroupBox.ResumeLayout(False)
        Me.AngleGroupBox.PerformLayout()
        Me.LayerGroupBox.ResumeLayout(False)
        Me.LayerGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents LayerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DataRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MapRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AttributeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AngleGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SpaceRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CommaRadio As System.Windows.Forms.RadioButton
    Friend WithEvents EnvelopeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TabRadio As System.Windows.Forms.RadioButton
End Class
End Namespace
