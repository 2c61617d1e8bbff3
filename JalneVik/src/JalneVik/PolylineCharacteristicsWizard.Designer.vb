Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolylineCharacteristicsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolylineCharacteristicsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.OptionGroup = New System.Windows.Forms.GroupBox
        Me.NewOption = New System.Windows.Forms.RadioButton
        Me.SameOption = New System.Windows.Forms.RadioButton
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.ShapeNoteLabel = New System.Windows.Forms.Label
        Me.HeadingLabel = New System.Windows.Forms.Label
        Me.FractionCheck = New System.Windows.Forms.CheckBox
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.OptionGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.HelpTitle = "4.4.3.2 Polyline Characteristics Wizard"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.FractionCheck)
        Me.ResultPage.Controls.Add(Me.OptionGroup)
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.cmbLay)
        Me.ResultPage.Controls.Add(Me.ShapeNoteLabel)
        Me.ResultPage.Controls.Add(Me.HeadingLabel)
        Me.ResultPage.FinishEnabled = True
        Me.ResultPage.HelpText = resources.GetString("WizardPage1.HelpText")
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "WizardPage1"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'OptionGroup
        '
        Me.OptionGroup.Controls.Add(Me.NewOption)
        Me.OptionGroup.Controls.Add(Me.SameOption)
        Me.OptionGroup.Location = New System.Drawing.Point(15, 64)
        Me.OptionGroup.Name = "fraOption"
        Me.OptionGroup.Size = New System.Drawing.Size(254, 49)
        Me.OptionGroup.TabIndex = 24
        Me.OptionGroup.TabStop = False
        Me.OptionGroup.Text = "Output table"
        Me.OptionGroup.Visible = False
        '
        'NewOption
        '
        Me.NewOption.AutoSize = True
        Me.NewOption.Checked = True
        Me.NewOption.Location = New System.Drawing.Point(145, 19)
        Me.NewOption.Name = "opNew"
        Me.NewOption.Size = New System.Drawing.Size(85, 17)
        Me.NewOption.TabIndex = 1
        Me.NewOption.TabStop = True
        Me.NewOption.Text = "New Dataset"
        Me.NewOption.UseVisualStyleBackColor = True
        '
        'SameOption
        '
        Me.SameOption.AutoSize = True
        Me.SameOption.Location = New System.Drawing.Point(16, 19)
        Me.SameOption.Name = "opSame"
        Me.SameOption.Size = New System.Drawing.Size(89, 17)
        Me.SameOption.TabIndex = 0
        Me.SameOption.Text = "Same Dataset"
        Me.SameOption.UseVisualStyleBackColor = True
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 135)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 136)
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
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 36)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'ShapeNoteLabel
        '
        Me.ShapeNoteLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ShapeNoteLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShapeNoteLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShapeNoteLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShapeNoteLabel.Location = New System.Drawing.Point(15, 116)
        Me.ShapeNoteLabel.Name = "labS2"
        Me.ShapeNoteLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShapeNoteLabel.Size = New System.Drawing.Size(254, 17)
        Me.ShapeNoteLabel.TabIndex = 16
        Me.ShapeNoteLabel.Text = "Result Polyline Attribute:"
        Me.ShapeNoteLabel.Visible = False
        '
        'HeadingLabel
        '
        Me.HeadingLabel.BackColor = System.Drawing.SystemColors.Control
        Me.HeadingLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.HeadingLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HeadingLabel.Location = New System.Drawing.Point(12, 16)
        Me.HeadingLabel.Name = "labS0"
        Me.HeadingLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HeadingLabel.Size = New System.Drawing.Size(220, 17)
        Me.HeadingLabel.TabIndex = 15
        Me.HeadingLabel.Text = "Input Feature Class:"
        '
        'FractionCheck
        '
        Me.FractionCheck.AutoSize = True
        Me.FractionCheck.Location = New System.Drawing.Point(14, 168)
        Me.FractionCheck.Name = "chkFract"
        Me.FractionCheck.Size = New System.Drawing.Size(157, 17)
        Me.FractionCheck.TabIndex = 26
        Me.FractionCheck.Text = "Report fractal dimension"
        Me.FractionCheck.UseVisualStyleBackColor = True
        '
        'PolylineCharacteristicsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PolylineCharacteristicsWizard"
        Me.Text = "Polyline Characteristics Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.OptionGroup.ResumeLayout(False)
        Me.OptionGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents ShapeNoteLabel As System.Windows.Forms.Label
    Public WithEvents HeadingLabel As System.Windows.Forms.Label
    Friend WithEvents OptionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NewOption As System.Windows.Forms.RadioButton
    Friend WithEvents SameOption As System.Windows.Forms.RadioButton
    Friend WithEvents FractionCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
