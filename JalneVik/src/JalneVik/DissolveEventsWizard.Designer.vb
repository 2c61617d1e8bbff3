Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DissolveEventsWizard
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DissolveEventsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.Status1Label = New System.Windows.Forms.Label
        Me.Status0Label = New System.Windows.Forms.Label
        Me.FieldPage = New NorlaTro.WizardPage
        Me.cmbIdField = New System.Windows.Forms.ComboBox
        Me.Status2Label = New System.Windows.Forms.Label
        Me.OptionGroupBox = New System.Windows.Forms.GroupBox
        Me.ThirdOption = New System.Windows.Forms.RadioButton
        Me.SecondOption = New System.Windows.Forms.RadioButton
        Me.FirstOption = New System.Windows.Forms.RadioButton
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.FieldPage.SuspendLayout()
        Me.OptionGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.Controls.Add(Me.FieldPage)
        Me.MainWizard.HelpTitle = ResourceLoader.GetString(252560)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = ResourceLoader.GetString(202133)
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Pages.Add(Me.FieldPage)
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
        Me.ResultPage.Controls.Add(Me.Status1Label)
        Me.ResultPage.Controls.Add(Me.Status0Label)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = ResourceLoader.GetString(22599)
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = ResourceLoader.GetString(202320)
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(ResourceLoader.GetString(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 154)
        Me.cmdResultShape.Name = ResourceLoader.GetString(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 155)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = ResourceLoader.GetString(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = ResourceLoader.GetString(202699)
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'Status1Label
        '
        Me.Status1Label.BackColor = System.Drawing.SystemColors.Control
        Me.Status1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Status1Label.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Status1Label.Location = New System.Drawing.Point(6, 125)
        Me.Status1Label.Name = ResourceLoader.GetString(202639)
        Me.Status1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Status1Label.Size = New System.Drawing.Size(266, 17)
        Me.Status1Label.TabIndex = 16
        Me.Status1Label.Text = ResourceLoader.GetString(252591)
        Me.Status1Label.Visible = False
        '
        'Status0Label
        '
        Me.Status0Label.BackColor = System.Drawing.SystemColors.Control
        Me.Status0Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Status0Label.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status0Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Status0Label.Location = New System.Drawing.Point(6, 29)
        Me.Status0Label.Name = ResourceLoader.GetString(202712)
        Me.Status0Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Status0Label.Size = New System.Drawing.Size(221, 17)
        Me.Status0Label.TabIndex = 15
        Me.Status0Label.Text = ResourceLoader.GetString(252652)
        '
        'FieldPage
        '
        Me.FieldPage.BackEnabled = True
        Me.FieldPage.Controls.Add(Me.cmbIdField)
        Me.FieldPage.Controls.Add(Me.Status2Label)
        Me.FieldPage.Controls.Add(Me.OptionGroupBox)
        Me.FieldPage.FinishEnabled = True
        Me.FieldPage.HelpText = ResourceLoader.GetString(22599)
        Me.FieldPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldPage.Name = ResourceLoader.GetString(202774)
        Me.FieldPage.NextEnabled = False
        Me.FieldPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldPage.TabIndex = 23
        Me.FieldPage.TabStop = False
        '
        'cmbIdField
        '
        Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbIdField.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIdField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbIdField.Location = New System.Drawing.Point(16, 37)
        Me.cmbIdField.Name = ResourceLoader.GetString(248971)
        Me.cmbIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbIdField.Size = New System.Drawing.Size(254, 22)
        Me.cmbIdField.TabIndex = 36
        Me.cmbIdField.Visible = False
        '
        'Status2Label
        '
        Me.Status2Label.BackColor = System.Drawing.SystemColors.Control
        Me.Status2Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Status2Label.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status2Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Status2Label.Location = New System.Drawing.Point(7, 16)
        Me.Status2Label.Name = ResourceLoader.GetString(202910)
        Me.Status2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Status2Label.Size = New System.Drawing.Size(159, 18)
        Me.Status2Label.TabIndex = 35
        Me.Status2Label.Text = ResourceLoader.GetString(252711)
        Me.Status2Label.Visible = False
        '
        'OptionGroupBox
        '
        Me.OptionGroupBox.Controls.Add(Me.ThirdOption)
        Me.OptionGroupBox.Controls.Add(Me.SecondOption)
        Me.OptionGroupBox.Controls.Add(Me.FirstOption)
        Me.OptionGroupBox.Location = New System.Drawing.Point(10, 92)
        Me.OptionGroupBox.Name = ResourceLoader.GetString(249059)
        Me.OptionGroupBox.Size = New System.Drawing.Size(263, 85)
        Me.OptionGroupBox.TabIndex = 34
        Me.OptionGroupBox.TabStop = False
        Me.OptionGroupBox.Text = ResourceLoader.GetString(252764)
        '
        'ThirdOption
        '
        Me.ThirdOption.AutoSize = True
        Me.ThirdOption.Location = New System.Drawing.Point(37, 62)
        Me.ThirdOption.Name = ResourceLoader.GetString(212277)
        Me.ThirdOption.Size = New System.Drawing.Size(78, 17)
        Me.ThirdOption.TabIndex = 27
        Me.ThirdOption.Text = ResourceLoader.GetString(252823)
        Me.ThirdOption.UseVisualStyleBackColor = True
        '
        'SecondOption
        '
        Me.SecondOption.AutoSize = True
        Me.SecondOption.Location = New System.Drawing.Point(37, 42)
        Me.SecondOption.Name = ResourceLoader.GetString(212299)
        Me.SecondOption.Size = New System.Drawing.Size(105, 17)
        Me.SecondOption.TabIndex = 26
        Me.SecondOption.Text = ResourceLoader.GetString(252844)
        Me.SecondOption.UseVisualStyleBackColor = True
        '
        'FirstOption
        '
        Me.FirstOption.AutoSize = True
        Me.FirstOption.Checked = True
        Me.FirstOption.Location = New System.Drawing.Point(37, 19)
        Me.FirstOption.Name = ResourceLoader.GetString(249210)
        Me.FirstOption.Size = New System.Drawing.Size(82, 17)
        Me.FirstOption.TabIndex = 25
        Me.FirstOption.TabStop = True
        Me.FirstOption.Text = ResourceLoader.GetString(252877)
        Me.FirstOption.UseVisualStyleBackColor = True
        '
        'DissolveEventsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = ResourceLoader.GetString(252900)
        Me.Text = ResourceLoader.GetString(252941)
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.FieldPage.ResumeLayout(False)
        Me.OptionGroupBox.ResumeLayout(False)
        Me.OptionGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Friend WithEvents FieldPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Status1Label As System.Windows.Forms.Label
    Public WithEvents Status0Label As System.Windows.Forms.Label
    Friend WithEvents OptionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SecondOption As System.Windows.Forms.RadioButton
    Friend WithEvents FirstOption As System.Windows.Forms.RadioButton
    Friend WithEvents ThirdOption As System.Windows.Forms.RadioButton
    Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
    Public WithEvents Status2Label As System.Windows.Forms.Label
End Class
End Namespace
