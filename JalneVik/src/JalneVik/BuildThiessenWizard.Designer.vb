Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildThiessenWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BuildThiessenWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.LayerPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.OptionsPage = New NorlaTro.WizardPage()
        Me.AttributesCheck = New System.Windows.Forms.CheckBox()
        Me.BufferCheck = New System.Windows.Forms.CheckBox()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.ToleranceBox = New System.Windows.Forms.TextBox()
        Me.labBuffer = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = "Building Thiessen Polygons"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = True
        Me.LayerPage.HelpText = "The properties below must be set before you can finish"
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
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
        Me.labS1.Text = "Thiessen Result Feature Class"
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
        Me.labS0.Text = "Input Layer"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.AttributesCheck)
        Me.OptionsPage.Controls.Add(Me.BufferCheck)
        Me.OptionsPage.Controls.Add(Me.UnitsLabel)
        Me.OptionsPage.Controls.Add(Me.ToleranceBox)
        Me.OptionsPage.Controls.Add(Me.labBuffer)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = "The properties below must be set before you can finish"
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'AttributesCheck
        '
        Me.AttributesCheck.AutoSize = True
        Me.AttributesCheck.Location = New System.Drawing.Point(9, 102)
        Me.AttributesCheck.Name = "chkAttributes"
        Me.AttributesCheck.Size = New System.Drawing.Size(103, 17)
        Me.AttributesCheck.TabIndex = 32
        Me.AttributesCheck.Text = "Carry attributes"
        Me.AttributesCheck.UseVisualStyleBackColor = True
        '
        'BufferCheck
        '
        Me.BufferCheck.AutoSize = True
        Me.BufferCheck.Location = New System.Drawing.Point(9, 19)
        Me.BufferCheck.Name = "chkBuffer"
        Me.BufferCheck.Size = New System.Drawing.Size(139, 17)
        Me.BufferCheck.TabIndex = 31
        Me.BufferCheck.Text = "Expand or Trim output"
        Me.BufferCheck.UseVisualStyleBackColor = True
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(218, 59)
        Me.UnitsLabel.Name = "labUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(52, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = "map units"
        Me.UnitsLabel.Visible = False
        '
        'ToleranceBox
        '
        Me.ToleranceBox.Location = New System.Drawing.Point(150, 55)
        Me.ToleranceBox.Name = "txtTolerance"
        Me.ToleranceBox.Size = New System.Drawing.Size(62, 20)
        Me.ToleranceBox.TabIndex = 27
        Me.ToleranceBox.Text = "0"
        Me.ToleranceBox.Visible = False
        '
        'labBuffer
        '
        Me.labBuffer.BackColor = System.Drawing.SystemColors.Control
        Me.labBuffer.Cursor = System.Windows.Forms.Cursors.Default
        Me.labBuffer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labBuffer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labBuffer.Location = New System.Drawing.Point(6, 56)
        Me.labBuffer.Name = "labBuffer"
        Me.labBuffer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labBuffer.Size = New System.Drawing.Size(138, 19)
        Me.labBuffer.TabIndex = 22
        Me.labBuffer.Text = "(optional) buffer by"
        Me.labBuffer.Visible = False
        '
        'BuildThiessenWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "BuildThiessenWizard"
        Me.Text = "Build Thiessen Polygons"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labBuffer As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceBox As System.Windows.Forms.TextBox
    Friend WithEvents BufferCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AttributesCheck As System.Windows.Forms.CheckBox

End Class
End Namespace
