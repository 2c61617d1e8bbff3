Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedMergeWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedMergeWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me._opHigh = New System.Windows.Forms.RadioButton
        Me._opSame = New System.Windows.Forms.RadioButton
        Me._opLow = New System.Windows.Forms.RadioButton
        Me._opErase = New System.Windows.Forms.RadioButton
        Me._cmbLay2 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me._lblFuzzyUnits = New System.Windows.Forms.Label
        Me._btnFuzzyReset = New System.Windows.Forms.Button
        Me._txtFuzzy = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Advanced Mering Tool"
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.Wizard1.Size = New System.Drawing.Size(460, 290)
        Me.Wizard1.StartItemIndex = 0
        Me.Wizard1.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "Specify one and only one target shape for this operation. A Target shape for a PA" & _
            "NOS operation is the shape with which all selected features from other layers wi" & _
            "ll be merged."
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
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
        Me.txtResult.Location = New System.Drawing.Point(18, 140)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 60)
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
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Characteristics of the selected shape"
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
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Target Shape"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.GroupBox1)
        Me.WizardPage2.Controls.Add(Me._cmbLay2)
        Me.WizardPage2.Controls.Add(Me.Label1)
        Me.WizardPage2.Controls.Add(Me._lblFuzzyUnits)
        Me.WizardPage2.Controls.Add(Me._btnFuzzyReset)
        Me.WizardPage2.Controls.Add(Me._txtFuzzy)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = App.ResourceLoader.GetString(212023)
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._opHigh)
        Me.GroupBox1.Controls.Add(Me._opSame)
        Me.GroupBox1.Controls.Add(Me._opLow)
        Me.GroupBox1.Controls.Add(Me._opErase)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 111)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(267, 72)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Erase non coincidents"
        '
        'opHigh
        '
        Me._opHigh.AutoSize = True
        Me._opHigh.Location = New System.Drawing.Point(165, 49)
        Me._opHigh.Name = "opHigh"
        Me._opHigh.Size = New System.Drawing.Size(47, 17)
        Me._opHigh.TabIndex = 3
        Me._opHigh.Text = "High"
        Me._opHigh.UseVisualStyleBackColor = True
        '
        'opSame
        '
        Me._opSame.AutoSize = True
        Me._opSame.Location = New System.Drawing.Point(165, 26)
        Me._opSame.Name = "opSame"
        Me._opSame.Size = New System.Drawing.Size(52, 17)
        Me._opSame.TabIndex = 2
        Me._opSame.Text = "Same"
        Me._opSame.UseVisualStyleBackColor = True
        '
        'opLow
        '
        Me._opLow.AutoSize = True
        Me._opLow.Checked = True
        Me._opLow.Location = New System.Drawing.Point(33, 49)
        Me._opLow.Name = "opLow"
        Me._opLow.Size = New System.Drawing.Size(45, 17)
        Me._opLow.TabIndex = 1
        Me._opLow.TabStop = True
        Me._opLow.Text = "Low"
        Me._opLow.UseVisualStyleBackColor = True
        '
        'opErase
        '
        Me._opErase.AutoSize = True
        Me._opErase.Location = New System.Drawing.Point(33, 26)
        Me._opErase.Name = "opErase"
        Me._opErase.Size = New System.Drawing.Size(52, 17)
        Me._opErase.TabIndex = 0
        Me._opErase.Text = "None"
        Me._opErase.UseVisualStyleBackColor = True
        '
        'cmbLay2
        '
        Me._cmbLay2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbLay2.FormattingEnabled = True
        Me._cmbLay2.Location = New System.Drawing.Point(18, 36)
        Me._cmbLay2.Name = "cmbLay2"
        Me._cmbLay2.Size = New System.Drawing.Size(202, 21)
        Me._cmbLay2.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(187, 17)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Select a layer to join"
        '
        'lblFuzzyUnits
        '
        Me._lblFuzzyUnits.AutoSize = True
        Me._lblFuzzyUnits.Location = New System.Drawing.Point(124, 89)
        Me._lblFuzzyUnits.Name = "lblFuzzyUnits"
        Me._lblFuzzyUnits.Size = New System.Drawing.Size(33, 13)
        Me._lblFuzzyUnits.TabIndex = 25
        Me._lblFuzzyUnits.Text = "Units"
        '
        'btnFuzzyReset
        '
        Me._btnFuzzyReset.Location = New System.Drawing.Point(198, 85)
        Me._btnFuzzyReset.Name = "btnFuzzyReset"
        Me._btnFuzzyReset.Size = New System.Drawing.Size(81, 20)
        Me._btnFuzzyReset.TabIndex = 20
        Me._btnFuzzyReset.Text = "Reset"
        Me._btnFuzzyReset.UseVisualStyleBackColor = True
        '
        'txtFuzzy
        '
        Me._txtFuzzy.Location = New System.Drawing.Point(18, 85)
        Me._txtFuzzy.Name = "txtFuzzy"
        Me._txtFuzzy.Size = New System.Drawing.Size(100, 20)
        Me._txtFuzzy.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Fuzzy factor (optional)"
        '
        'AdvancedMergeWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "AdvancedMergeWizard"
        Me.Text = "Merge Wizard"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents _btnFuzzyReset As System.Windows.Forms.Button
    Friend WithEvents _txtFuzzy As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _lblFuzzyUnits As System.Windows.Forms.Label
    Friend WithEvents _cmbLay2 As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents _opHigh As System.Windows.Forms.RadioButton
    Friend WithEvents _opSame As System.Windows.Forms.RadioButton
    Friend WithEvents _opLow As System.Windows.Forms.RadioButton
    Friend WithEvents _opErase As System.Windows.Forms.RadioButton
End Class
End Namespace
