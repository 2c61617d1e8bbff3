Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClipEraseWizard
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form. 
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClipEraseWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.ResultPromptLabel = New System.Windows.Forms.Label
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.ResultPage = New NorlaTro.WizardPage
        Me.TargetLayerComboBox = New System.Windows.Forms.ComboBox
        Me.labClipLayer = New System.Windows.Forms.Label
        Me.FuzzyUnitsLabel = New System.Windows.Forms.Label
        Me.FuzzyResetButton = New System.Windows.Forms.Button
        Me.FuzzyTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.HelpTitle = "Clip Points with a polygons"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.LayerComboBox)
        Me.LayerPage.Controls.Add(Me.ResultPromptLabel)
        Me.LayerPage.Controls.Add(Me.LayerPromptLabel)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "Select Polygon Layer for Erase/Clip."
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "LayerPage"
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
        Me.txtResult.Location = New System.Drawing.Point(18, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(18, 60)
        Me.LayerComboBox.Name = "LayerComboBox"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(251, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'ResultPromptLabel
        '
        Me.ResultPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultPromptLabel.Location = New System.Drawing.Point(15, 105)
        Me.ResultPromptLabel.Name = "ResultPromptLabel"
        Me.ResultPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultPromptLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultPromptLabel.TabIndex = 16
        Me.ResultPromptLabel.Text = "Save as ..."
        Me.ResultPromptLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerPromptLabel.Name = "LayerPromptLabel"
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = "Select Polygon Layer"
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.TargetLayerComboBox)
        Me.ResultPage.Controls.Add(Me.labClipLayer)
        Me.ResultPage.Controls.Add(Me.FuzzyUnitsLabel)
        Me.ResultPage.Controls.Add(Me.FuzzyResetButton)
        Me.ResultPage.Controls.Add(Me.FuzzyTextBox)
        Me.ResultPage.Controls.Add(Me.Label2)
        Me.ResultPage.FinishEnabled = True
        Me.ResultPage.HelpText = "Check the box of the layer(s) that you want to use as the clip layer."
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "ResultPage"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 22
        Me.ResultPage.TabStop = False
        '
        'TargetLayerComboBox
        '
        Me.TargetLayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetLayerComboBox.FormattingEnabled = True
        Me.TargetLayerComboBox.Location = New System.Drawing.Point(18, 59)
        Me.TargetLayerComboBox.Name = "TargetLayerComboBox"
        Me.TargetLayerComboBox.Size = New System.Drawing.Size(202, 21)
        Me.TargetLayerComboBox.TabIndex = 27
        '
        'labClipLayer
        '
        Me.labClipLayer.BackColor = System.Drawing.SystemColors.Control
        Me.labClipLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.labClipLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labClipLayer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labClipLayer.Location = New System.Drawing.Point(15, 27)
        Me.labClipLayer.Name = "labClipLayer"
        Me.labClipLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labClipLayer.Size = New System.Drawing.Size(187, 17)
        Me.labClipLayer.TabIndex = 26
        Me.labClipLayer.Text = "Select Polygon Clip Layer"
        '
        'FuzzyUnitsLabel
        '
        Me.FuzzyUnitsLabel.AutoSize = True
        Me.FuzzyUnitsLabel.Location = New System.Drawing.Point(124, 140)
        Me.FuzzyUnitsLabel.Name = "FuzzyUnitsLabel"
        Me.FuzzyUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.FuzzyUnitsLabel.TabIndex = 25
        Me.FuzzyUnitsLabel.Text = "units"
        '
        'FuzzyResetButton
        '
        Me.FuzzyResetButton.Location = New System.Drawing.Point(198, 136)
        Me.FuzzyResetButton.Name = "FuzzyResetButton"
        Me.FuzzyResetButton.Size = New System.Drawing.Size(81, 20)
        Me.FuzzyResetButton.TabIndex = 20
        Me.FuzzyResetButton.Text = "Reset Default"
        Me.FuzzyResetButton.UseVisualStyleBackColor = True
        '
        'FuzzyTextBox
        '
        Me.FuzzyTextBox.Location = New System.Drawing.Point(18, 136)
        Me.FuzzyTextBox.Name = "FuzzyTextBox"
        Me.FuzzyTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FuzzyTextBox.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 116)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Find Feature Distance/Fuzzy tolerance"
        '
        'ClipEraseWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ClipEraseWizard"
        Me.Text = "Clip Points with a polygons"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents ResultPromptLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Friend WithEvents FuzzyResetButton As System.Windows.Forms.Button
    Friend WithEvents FuzzyTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FuzzyUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents TargetLayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents labClipLayer As System.Windows.Forms.Label
End Class
End Namespace
