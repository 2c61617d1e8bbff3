Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OverlayEventsWizard
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OverlayEventsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.SelectionPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.SourceCombo = New System.Windows.Forms.ComboBox
        Me.SecondLabel = New System.Windows.Forms.Label
        Me.FirstLabel = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.TargetCombo = New System.Windows.Forms.ComboBox
        Me.ThirdLabel = New System.Windows.Forms.Label
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.ThirdOption = New System.Windows.Forms.RadioButton
        Me.SecondOption = New System.Windows.Forms.RadioButton
        Me.DefaultOption = New System.Windows.Forms.RadioButton
        Me.MainWizard.SuspendLayout()
        Me.SelectionPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.SelectionPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = "ET GeoWizards 11.6 - Technical Preview 2"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.SelectionPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'SelectionPage
        '
        Me.SelectionPage.BackEnabled = True
        Me.SelectionPage.Controls.Add(Me.cmdResultShape)
        Me.SelectionPage.Controls.Add(Me.txtResult)
        Me.SelectionPage.Controls.Add(Me.SourceCombo)
        Me.SelectionPage.Controls.Add(Me.SecondLabel)
        Me.SelectionPage.Controls.Add(Me.FirstLabel)
        Me.SelectionPage.FinishEnabled = False
        Me.SelectionPage.HelpText = "?"
        Me.SelectionPage.Location = New System.Drawing.Point(0, 50)
        Me.SelectionPage.Name = "WizardPage1"
        Me.SelectionPage.NextEnabled = False
        Me.SelectionPage.Size = New System.Drawing.Size(285, 200)
        Me.SelectionPage.TabIndex = 21
        Me.SelectionPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 154)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 155)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'SourceCombo
        '
        Me.SourceCombo.BackColor = System.Drawing.SystemColors.Window
        Me.SourceCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.SourceCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SourceCombo.Location = New System.Drawing.Point(15, 60)
        Me.SourceCombo.Name = "cmbLay"
        Me.SourceCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceCombo.Size = New System.Drawing.Size(254, 22)
        Me.SourceCombo.TabIndex = 17
        '
        'SecondLabel
        '
        Me.SecondLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SecondLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SecondLabel.Location = New System.Drawing.Point(6, 125)
        Me.SecondLabel.Name = "labS1"
        Me.SecondLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLabel.Size = New System.Drawing.Size(266, 17)
        Me.SecondLabel.TabIndex = 16
        Me.SecondLabel.Text = "labS1"
        Me.SecondLabel.Visible = False
        '
        'FirstLabel
        '
        Me.FirstLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FirstLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FirstLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FirstLabel.Location = New System.Drawing.Point(6, 29)
        Me.FirstLabel.Name = "labS0"
        Me.FirstLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FirstLabel.Size = New System.Drawing.Size(221, 17)
        Me.FirstLabel.TabIndex = 15
        Me.FirstLabel.Text = "Choose Input Events layer"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.TargetCombo)
        Me.OptionsPage.Controls.Add(Me.ThirdLabel)
        Me.OptionsPage.Controls.Add(Me.OptionsGroup)
        Me.OptionsPage.FinishEnabled = False
        Me.OptionsPage.HelpText = "?"
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'TargetCombo
        '
        Me.TargetCombo.BackColor = System.Drawing.SystemColors.Window
        Me.TargetCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TargetCombo.Location = New System.Drawing.Point(16, 37)
        Me.TargetCombo.Name = "cmbLay1"
        Me.TargetCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetCombo.Size = New System.Drawing.Size(254, 22)
        Me.TargetCombo.TabIndex = 36
        Me.TargetCombo.Visible = False
        '
        'ThirdLabel
        '
        Me.ThirdLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ThirdLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ThirdLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ThirdLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ThirdLabel.Location = New System.Drawing.Point(7, 16)
        Me.ThirdLabel.Name = "labS2"
        Me.ThirdLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ThirdLabel.Size = New System.Drawing.Size(263, 18)
        Me.ThirdLabel.TabIndex = 35
        Me.ThirdLabel.Text = "Choose Input Deformation layer"
        Me.ThirdLabel.Visible = False
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.ThirdOption)
        Me.OptionsGroup.Controls.Add(Me.SecondOption)
        Me.OptionsGroup.Controls.Add(Me.DefaultOption)
        Me.OptionsGroup.Location = New System.Drawing.Point(10, 92)
        Me.OptionsGroup.Name = "GroupBox3"
        Me.OptionsGroup.Size = New System.Drawing.Size(263, 85)
        Me.OptionsGroup.TabIndex = 34
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Polygon deformation area:"
        '
        'ThirdOption
        '
        Me.ThirdOption.AutoSize = True
        Me.ThirdOption.Location = New System.Drawing.Point(37, 62)
        Me.ThirdOption.Name = "op1"
        Me.ThirdOption.Size = New System.Drawing.Size(78, 17)
        Me.ThirdOption.TabIndex = 27
        Me.ThirdOption.Text = "Buffer Area"
        Me.ThirdOption.UseVisualStyleBackColor = True
        '
        'SecondOption
        '
        Me.SecondOption.AutoSize = True
        Me.SecondOption.Location = New System.Drawing.Point(37, 42)
        Me.SecondOption.Name = "op0"
        Me.SecondOption.Size = New System.Drawing.Size(105, 17)
        Me.SecondOption.TabIndex = 26
        Me.SecondOption.Text = "Intersection Area"
        Me.SecondOption.UseVisualStyleBackColor = True
        '
        'DefaultOption
        '
        Me.DefaultOption.AutoSize = True
        Me.DefaultOption.Checked = True
        Me.DefaultOption.Location = New System.Drawing.Point(37, 19)
        Me.DefaultOption.Name = "op2"
        Me.DefaultOption.Size = New System.Drawing.Size(82, 17)
        Me.DefaultOption.TabIndex = 25
        Me.DefaultOption.TabStop = True
        Me.DefaultOption.Text = "Deformation"
        Me.DefaultOption.UseVisualStyleBackColor = True
        '
        'OverlayEventsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "OverlayEventsWizard"
        Me.Text = "Overlay Events Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.SelectionPage.ResumeLayout(False)
        Me.SelectionPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents SelectionPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents SourceCombo As System.Windows.Forms.ComboBox
    Public WithEvents SecondLabel As System.Windows.Forms.Label
    Public WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ThirdOption As System.Windows.Forms.RadioButton
    Friend WithEvents SecondOption As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultOption As System.Windows.Forms.RadioButton
    Public WithEvents TargetCombo As System.Windows.Forms.ComboBox
    Public WithEvents ThirdLabel As System.Windows.Forms.Label
End Class
End Namespace
