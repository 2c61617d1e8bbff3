Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MarkDuplicatesWizard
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
        Me.MainWizard = New NorlaTro.Wizard()
        Me.OptionsPage = New NorlaTro.WizardPage()
        Me.CountOption = New System.Windows.Forms.RadioButton()
        Me.IdOption = New System.Windows.Forms.RadioButton()
        Me.FieldCombo = New System.Windows.Forms.ComboBox()
        Me.LayerCombo = New System.Windows.Forms.ComboBox()
        Me.FieldHintLabel = New System.Windows.Forms.Label()
        Me.LayerHintLabel = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = ResourceLoader.ane(143739)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = ResourceLoader.ane(202133)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.CountOption)
        Me.OptionsPage.Controls.Add(Me.IdOption)
        Me.OptionsPage.Controls.Add(Me.FieldCombo)
        Me.OptionsPage.Controls.Add(Me.LayerCombo)
        Me.OptionsPage.Controls.Add(Me.FieldHintLabel)
        Me.OptionsPage.Controls.Add(Me.LayerHintLabel)
        Me.OptionsPage.FinishEnabled = False
        Me.OptionsPage.HelpText = ResourceLoader.ane(223458)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = ResourceLoader.ane(202320)
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 21
        Me.OptionsPage.TabStop = False
        '
        'CountOption
        '
        Me.CountOption.AutoSize = True
        Me.CountOption.Checked = True
        Me.CountOption.Location = New System.Drawing.Point(15, 163)
        Me.CountOption.Name = ResourceLoader.ane(223465)
        Me.CountOption.Size = New System.Drawing.Size(254, 17)
        Me.CountOption.TabIndex = 30
        Me.CountOption.TabStop = True
        Me.CountOption.Text = ResourceLoader.ane(223480)
        Me.CountOption.UseVisualStyleBackColor = True
        '
        'IdOption
        '
        Me.IdOption.AutoSize = True
        Me.IdOption.Location = New System.Drawing.Point(15, 129)
        Me.IdOption.Name = ResourceLoader.ane(223579)
        Me.IdOption.Size = New System.Drawing.Size(240, 17)
        Me.IdOption.TabIndex = 29
        Me.IdOption.Text = ResourceLoader.ane(223588)
        Me.IdOption.UseVisualStyleBackColor = True
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(15, 93)
        Me.FieldCombo.Name = ResourceLoader.ane(211043)
        Me.FieldCombo.Size = New System.Drawing.Size(229, 21)
        Me.FieldCombo.TabIndex = 28
        '
        'LayerCombo
        '
        Me.LayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerCombo.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerCombo.Location = New System.Drawing.Point(15, 36)
        Me.LayerCombo.Name = ResourceLoader.ane(202699)
        Me.LayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.LayerCombo.TabIndex = 17
        '
        'FieldHintLabel
        '
        Me.FieldHintLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FieldHintLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FieldHintLabel.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldHintLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldHintLabel.Location = New System.Drawing.Point(12, 73)
        Me.FieldHintLabel.Name = ResourceLoader.ane(202910)
        Me.FieldHintLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FieldHintLabel.Size = New System.Drawing.Size(254, 17)
        Me.FieldHintLabel.TabIndex = 16
        Me.FieldHintLabel.Text = ResourceLoader.ane(223683)
        Me.FieldHintLabel.Visible = False
        '
        'LayerHintLabel
        '
        Me.LayerHintLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerHintLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerHintLabel.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerHintLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerHintLabel.Location = New System.Drawing.Point(12, 16)
        Me.LayerHintLabel.Name = ResourceLoader.ane(202712)
        Me.LayerHintLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerHintLabel.Size = New System.Drawing.Size(220, 17)
        Me.LayerHintLabel.TabIndex = 15
        Me.LayerHintLabel.Text = ResourceLoader.ane(223772)
        '
        'MarkDuplicatesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = ResourceLoader.ane(223809)
        Me.Text = ResourceLoader.ane(223850)
        Me.MainWizard.ResumeLayout(False)
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents LayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents FieldHintLabel As System.Windows.Forms.Label
    Public WithEvents LayerHintLabel As System.Windows.Forms.Label
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents CountOption As System.Windows.Forms.RadioButton
    Friend WithEvents IdOption As System.Windows.Forms.RadioButton
End Class
End Namespace
