Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildConvexHullWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BuildConvexHullWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.ResultPromptLabel = New System.Windows.Forms.Label
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.BufferPage = New NorlaTro.WizardPage
        Me.BufferCheckBox = New System.Windows.Forms.CheckBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox
        Me.labBuffer = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.BufferPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.Controls.Add(Me.BufferPage)
        Me.MainWizard.HelpTitle = "Elvis Rocks!"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Pages.Add(Me.BufferPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.LayerComboBox)
        Me.ResultPage.Controls.Add(Me.ResultPromptLabel)
        Me.ResultPage.Controls.Add(Me.LayerPromptLabel)
        Me.ResultPage.FinishEnabled = True
        Me.ResultPage.HelpText = ""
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
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = "cmbLay"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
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
        Me.ResultPromptLabel.Text = "Output Feature Class"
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
        Me.LayerPromptLabel.Size = New System.Drawing.Size(209, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = "Input Features"
        '
        'BufferPage
        '
        Me.BufferPage.BackEnabled = True
        Me.BufferPage.Controls.Add(Me.BufferCheckBox)
        Me.BufferPage.Controls.Add(Me.UnitsLabel)
        Me.BufferPage.Controls.Add(Me.ToleranceTextBox)
        Me.BufferPage.Controls.Add(Me.labBuffer)
        Me.BufferPage.FinishEnabled = True
        Me.BufferPage.HelpText = ""
        Me.BufferPage.Location = New System.Drawing.Point(0, 50)
        Me.BufferPage.Name = "WizardPage2"
        Me.BufferPage.NextEnabled = False
        Me.BufferPage.Size = New System.Drawing.Size(285, 200)
        Me.BufferPage.TabIndex = 23
        Me.BufferPage.TabStop = False
        '
        'BufferCheckBox
        '
        Me.BufferCheckBox.AutoSize = True
        Me.BufferCheckBox.Location = New System.Drawing.Point(9, 19)
        Me.BufferCheckBox.Name = "chkBuffer"
        Me.BufferCheckBox.Size = New System.Drawing.Size(129, 17)
        Me.BufferCheckBox.TabIndex = 31
        Me.BufferCheckBox.Text = "Add Buffer Distance"
        Me.BufferCheckBox.UseVisualStyleBackColor = True
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(218, 59)
        Me.UnitsLabel.Name = "Label0"
        Me.UnitsLabel.Size = New System.Drawing.Size(52, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = "in Meters"
        Me.UnitsLabel.Visible = False
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(150, 55)
        Me.ToleranceTextBox.Name = "txtTolerance"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(62, 20)
        Me.ToleranceTextBox.TabIndex = 27
        Me.ToleranceTextBox.Text = "0"
        Me.ToleranceTextBox.Visible = False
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
        Me.labBuffer.Text = "Buffer Width :"
        Me.labBuffer.Visible = False
        '
        'BuildConvexHullWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "BuildConvexHullWizard"
        Me.Text = "Build Convex Hull Wizard XP"
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.BufferPage.ResumeLayout(False)
        Me.BufferPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Friend WithEvents BufferPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents ResultPromptLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Public WithEvents labBuffer As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BufferCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
