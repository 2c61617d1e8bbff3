Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportNodesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportNodesWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.SourcePage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerCombo = New System.Windows.Forms.ComboBox
        Me.ResultPromptLabel = New System.Windows.Forms.Label
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.TargetPage = New NorlaTro.WizardPage
        Me.FieldCombo = New System.Windows.Forms.ComboBox
        Me.RegularCheck = New System.Windows.Forms.CheckBox
        Me.PseudoCheck = New System.Windows.Forms.CheckBox
        Me.DanglingCheck = New System.Windows.Forms.CheckBox
        Me.AllCheck = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.SourcePage.SuspendLayout()
        Me.TargetPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.SourcePage)
        Me.MainWizard.Controls.Add(Me.TargetPage)
        Me.MainWizard.HelpTitle = ""
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.SourcePage)
        Me.MainWizard.Pages.Add(Me.TargetPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'SourcePage
        '
        Me.SourcePage.BackEnabled = True
        Me.SourcePage.Controls.Add(Me.cmdResultShape)
        Me.SourcePage.Controls.Add(Me.txtResult)
        Me.SourcePage.Controls.Add(Me.LayerCombo)
        Me.SourcePage.Controls.Add(Me.ResultPromptLabel)
        Me.SourcePage.Controls.Add(Me.LayerPromptLabel)
        Me.SourcePage.FinishEnabled = False
        Me.SourcePage.HelpText = ""
        Me.SourcePage.Location = New System.Drawing.Point(0, 50)
        Me.SourcePage.Name = "WizardPage1"
        Me.SourcePage.NextEnabled = False
        Me.SourcePage.Size = New System.Drawing.Size(285, 200)
        Me.SourcePage.TabIndex = 21
        Me.SourcePage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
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
        'LayerCombo
        '
        Me.LayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerCombo.Location = New System.Drawing.Point(15, 60)
        Me.LayerCombo.Name = "cmbLay"
        Me.LayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.LayerCombo.TabIndex = 17
        '
        'ResultPromptLabel
        '
        Me.ResultPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultPromptLabel.Location = New System.Drawing.Point(15, 105)
        Me.ResultPromptLabel.Name = "labS1"
        Me.ResultPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultPromptLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultPromptLabel.TabIndex = 16
        Me.ResultPromptLabel.Text = "Choose filename of result shape"
        Me.ResultPromptLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerPromptLabel.Name = "labS0"
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = "Choose layer of feature class"
        '
        'TargetPage
        '
        Me.TargetPage.BackEnabled = True
        Me.TargetPage.Controls.Add(Me.FieldCombo)
        Me.TargetPage.Controls.Add(Me.RegularCheck)
        Me.TargetPage.Controls.Add(Me.PseudoCheck)
        Me.TargetPage.Controls.Add(Me.DanglingCheck)
        Me.TargetPage.Controls.Add(Me.AllCheck)
        Me.TargetPage.Controls.Add(Me.Label1)
        Me.TargetPage.Controls.Add(Me.Label2)
        Me.TargetPage.FinishEnabled = False
        Me.TargetPage.HelpText = ""
        Me.TargetPage.Location = New System.Drawing.Point(0, 50)
        Me.TargetPage.Name = "WizardPage2"
        Me.TargetPage.NextEnabled = False
        Me.TargetPage.Size = New System.Drawing.Size(285, 200)
        Me.TargetPage.TabIndex = 22
        Me.TargetPage.TabStop = False
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(30, 159)
        Me.FieldCombo.Name = "lstFields"
        Me.FieldCombo.Size = New System.Drawing.Size(229, 21)
        Me.FieldCombo.TabIndex = 26
        '
        'RegularCheck
        '
        Me.RegularCheck.AutoSize = True
        Me.RegularCheck.Checked = True
        Me.RegularCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RegularCheck.Location = New System.Drawing.Point(172, 89)
        Me.RegularCheck.Name = "chkRegular"
        Me.RegularCheck.Size = New System.Drawing.Size(63, 17)
        Me.RegularCheck.TabIndex = 25
        Me.RegularCheck.Text = "Regular"
        Me.RegularCheck.UseVisualStyleBackColor = True
        '
        'PseudoCheck
        '
        Me.PseudoCheck.AutoSize = True
        Me.PseudoCheck.Checked = True
        Me.PseudoCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PseudoCheck.Location = New System.Drawing.Point(104, 89)
        Me.PseudoCheck.Name = "chkAll"
        Me.PseudoCheck.Size = New System.Drawing.Size(62, 17)
        Me.PseudoCheck.TabIndex = 24
        Me.PseudoCheck.Text = "Pseudo"
        Me.PseudoCheck.UseVisualStyleBackColor = True
        '
        'DanglingCheck
        '
        Me.DanglingCheck.AutoSize = True
        Me.DanglingCheck.Checked = True
        Me.DanglingCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DanglingCheck.Location = New System.Drawing.Point(30, 89)
        Me.DanglingCheck.Name = "chkPseudo"
        Me.DanglingCheck.Size = New System.Drawing.Size(68, 17)
        Me.DanglingCheck.TabIndex = 23
        Me.DanglingCheck.Text = "Dangling"
        Me.DanglingCheck.UseVisualStyleBackColor = True
        '
        'AllCheck
        '
        Me.AllCheck.AutoSize = True
        Me.AllCheck.Checked = True
        Me.AllCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AllCheck.Location = New System.Drawing.Point(18, 54)
        Me.AllCheck.Name = "chkDangling"
        Me.AllCheck.Size = New System.Drawing.Size(37, 17)
        Me.AllCheck.TabIndex = 22
        Me.AllCheck.Text = "All"
        Me.AllCheck.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(187, 17)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Identifier field for export node"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(264, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Select node or dangling nodes to be exported"
        '
        'ExportNodesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ExportNodesWizard"
        Me.Text = "Export Nodes"
        Me.MainWizard.ResumeLayout(False)
        Me.SourcePage.ResumeLayout(False)
        Me.SourcePage.PerformLayout()
        Me.TargetPage.ResumeLayout(False)
        Me.TargetPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents SourcePage As NorlaTro.WizardPage
    Friend WithEvents TargetPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents ResultPromptLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PseudoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DanglingCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AllCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RegularCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
