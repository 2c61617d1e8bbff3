Imports App.ResourceLoader

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenerateWizard
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請勿使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GenerateWizard))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Wizard = New NorlaTro.Wizard
        Me.SourcePage = New NorlaTro.WizardPage
        Me.PreviewButton = New System.Windows.Forms.Button
        Me.CloseCheck = New System.Windows.Forms.CheckBox
        Me.ReferenceGroup = New System.Windows.Forms.GroupBox
        Me.ReferenceButton = New System.Windows.Forms.Button
        Me.ReferenceLabel = New System.Windows.Forms.Label
        Me.TypeCombo = New System.Windows.Forms.ComboBox
        Me.ShapeLabel = New System.Windows.Forms.Label
        Me.cmdSource = New System.Windows.Forms.Button
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.ResultLabel = New System.Windows.Forms.Label
        Me.IntroLabel = New System.Windows.Forms.Label
        Me.FieldsPage = New NorlaTro.WizardPage
        Me.AttachCheck = New System.Windows.Forms.CheckBox
        Me.labFields = New System.Windows.Forms.Label
        Me.FieldGrid = New System.Windows.Forms.DataGridView
        Me.SpareColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SpareColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SpareColumnThree = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OptionsList = New System.Windows.Forms.ListBox
        Me.FieldsList = New System.Windows.Forms.ListBox
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnCategory = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnDigits = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnDecimals = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard.SuspendLayout()
        Me.SourcePage.SuspendLayout()
        Me.ReferenceGroup.SuspendLayout()
        Me.FieldsPage.SuspendLayout()
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Wizard
        '
        Me.Wizard.Controls.Add(Me.SourcePage)
        Me.Wizard.Controls.Add(Me.FieldsPage)
        Me.Wizard.HelpTitle = GetETString(244004)
        Me.Wizard.Location = New System.Drawing.Point(12, 12)
        Me.Wizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard.Name = GetETString(202133)
        Me.Wizard.Pages.Add(Me.SourcePage)
        Me.Wizard.Pages.Add(Me.FieldsPage)
        Me.Wizard.Size = New System.Drawing.Size(460, 290)
        Me.Wizard.StartItemIndex = 0
        Me.Wizard.TabIndex = 0
        '
        'SourcePage
        '
        Me.SourcePage.BackEnabled = True
        Me.SourcePage.Controls.Add(Me.PreviewButton)
        Me.SourcePage.Controls.Add(Me.CloseCheck)
        Me.SourcePage.Controls.Add(Me.ReferenceGroup)
        Me.SourcePage.Controls.Add(Me.TypeCombo)
        Me.SourcePage.Controls.Add(Me.ShapeLabel)
        Me.SourcePage.Controls.Add(Me.cmdSource)
        Me.SourcePage.Controls.Add(Me.txtSource)
        Me.SourcePage.Controls.Add(Me.cmdResultShape)
        Me.SourcePage.Controls.Add(Me.txtResult)
        Me.SourcePage.Controls.Add(Me.ResultLabel)
        Me.SourcePage.Controls.Add(Me.IntroLabel)
        Me.SourcePage.FinishEnabled = False
        Me.SourcePage.HelpText = GetETString(210451)
        Me.SourcePage.Location = New System.Drawing.Point(0, 50)
        Me.SourcePage.Name = GetETString(202320)
        Me.SourcePage.NextEnabled = False
        Me.SourcePage.Size = New System.Drawing.Size(285, 200)
        Me.SourcePage.TabIndex = 21
        Me.SourcePage.TabStop = False
        '
        'PreviewButton
        '
        Me.PreviewButton.Enabled = False
        Me.PreviewButton.Location = New System.Drawing.Point(226, 29)
        Me.PreviewButton.Name = GetETString(244021)
        Me.PreviewButton.Size = New System.Drawing.Size(53, 21)
        Me.PreviewButton.TabIndex = 34
        Me.PreviewButton.Text = GetETString(244042)
        Me.PreviewButton.UseVisualStyleBackColor = True
        '
        'CloseCheck
        '
        Me.CloseCheck.AutoSize = True
        Me.CloseCheck.Location = New System.Drawing.Point(189, 73)
        Me.CloseCheck.Name = GetETString(244057)
        Me.CloseCheck.Size = New System.Drawing.Size(90, 17)
        Me.CloseCheck.TabIndex = 33
        Me.CloseCheck.Text = GetETString(163592)
        Me.CloseCheck.UseVisualStyleBackColor = True
        Me.CloseCheck.Visible = False
        '
        'ReferenceGroup
        '
        Me.ReferenceGroup.Controls.Add(Me.ReferenceButton)
        Me.ReferenceGroup.Controls.Add(Me.ReferenceLabel)
        Me.ReferenceGroup.Location = New System.Drawing.Point(6, 96)
        Me.ReferenceGroup.Name = GetETString(209331)
        Me.ReferenceGroup.Size = New System.Drawing.Size(273, 55)
        Me.ReferenceGroup.TabIndex = 32
        Me.ReferenceGroup.TabStop = False
        Me.ReferenceGroup.Text = GetETString(244074)
        Me.ReferenceGroup.Visible = False
        '
        'ReferenceButton
        '
        Me.ReferenceButton.Location = New System.Drawing.Point(10, 31)
        Me.ReferenceButton.Name = GetETString(209395)
        Me.ReferenceButton.Size = New System.Drawing.Size(249, 20)
        Me.ReferenceButton.TabIndex = 1
        Me.ReferenceButton.Text = GetETString(212897)
        Me.ReferenceButton.UseVisualStyleBackColor = True
        '
        'ReferenceLabel
        '
        Me.ReferenceLabel.AutoSize = True
        Me.ReferenceLabel.Location = New System.Drawing.Point(7, 16)
        Me.ReferenceLabel.Name = GetETString(209473)
        Me.ReferenceLabel.Size = New System.Drawing.Size(41, 13)
        Me.ReferenceLabel.TabIndex = 0
        Me.ReferenceLabel.Text = GetETString(209488)
        '
        'TypeCombo
        '
        Me.TypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeCombo.FormattingEnabled = True
        Me.TypeCombo.Location = New System.Drawing.Point(15, 71)
        Me.TypeCombo.Name = GetETString(213027)
        Me.TypeCombo.Size = New System.Drawing.Size(168, 21)
        Me.TypeCombo.TabIndex = 31
        Me.TypeCombo.Visible = False
        '
        'ShapeLabel
        '
        Me.ShapeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ShapeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShapeLabel.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShapeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShapeLabel.Location = New System.Drawing.Point(15, 157)
        Me.ShapeLabel.Name = GetETString(202910)
        Me.ShapeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShapeLabel.Size = New System.Drawing.Size(254, 17)
        Me.ShapeLabel.TabIndex = 30
        Me.ShapeLabel.Text = GetETString(244145)
        Me.ShapeLabel.Visible = False
        '
        'cmdSource
        '
        Me.cmdSource.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSource.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSource.Image = CType(resources.GetObject(GetETString(244200)), System.Drawing.Image)
        Me.cmdSource.Location = New System.Drawing.Point(189, 29)
        Me.cmdSource.Name = GetETString(244231)
        Me.cmdSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSource.Size = New System.Drawing.Size(25, 21)
        Me.cmdSource.TabIndex = 29
        Me.cmdSource.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSource.UseVisualStyleBackColor = False
        '
        'txtSource
        '
        Me.txtSource.AcceptsReturn = True
        Me.txtSource.BackColor = System.Drawing.SystemColors.Window
        Me.txtSource.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSource.Enabled = False
        Me.txtSource.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSource.Location = New System.Drawing.Point(15, 29)
        Me.txtSource.MaxLength = 0
        Me.txtSource.Name = GetETString(244250)
        Me.txtSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSource.Size = New System.Drawing.Size(168, 20)
        Me.txtSource.TabIndex = 28
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(GetETString(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 173)
        Me.cmdResultShape.Name = GetETString(137228)
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 27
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
        Me.txtResult.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 174)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = GetETString(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 26
        Me.txtResult.Visible = False
        '
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 55)
        Me.ResultLabel.Name = GetETString(202639)
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 24
        Me.ResultLabel.Text = GetETString(244269)
        Me.ResultLabel.Visible = False
        '
        'IntroLabel
        '
        Me.IntroLabel.BackColor = System.Drawing.SystemColors.Control
        Me.IntroLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IntroLabel.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IntroLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IntroLabel.Location = New System.Drawing.Point(15, 13)
        Me.IntroLabel.Name = GetETString(202712)
        Me.IntroLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IntroLabel.Size = New System.Drawing.Size(213, 17)
        Me.IntroLabel.TabIndex = 23
        Me.IntroLabel.Text = GetETString(244308)
        '
        'FieldsPage
        '
        Me.FieldsPage.BackEnabled = True
        Me.FieldsPage.Controls.Add(Me.AttachCheck)
        Me.FieldsPage.Controls.Add(Me.labFields)
        Me.FieldsPage.Controls.Add(Me.FieldGrid)
        Me.FieldsPage.FinishEnabled = False
        Me.FieldsPage.HelpText = GetETString(210676)
        Me.FieldsPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldsPage.Name = GetETString(202774)
        Me.FieldsPage.NextEnabled = False
        Me.FieldsPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldsPage.TabIndex = 24
        Me.FieldsPage.TabStop = False
        '
        'AttachCheck
        '
        Me.AttachCheck.AutoSize = True
        Me.AttachCheck.Location = New System.Drawing.Point(9, 14)
        Me.AttachCheck.Name = GetETString(213089)
        Me.AttachCheck.Size = New System.Drawing.Size(158, 17)
        Me.AttachCheck.TabIndex = 22
        Me.AttachCheck.Text = GetETString(244351)
        Me.AttachCheck.UseVisualStyleBackColor = True
        '
        'labFields
        '
        Me.labFields.BackColor = System.Drawing.SystemColors.Control
        Me.labFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.labFields.Font = New System.Drawing.Font(GetETString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labFields.Location = New System.Drawing.Point(6, 34)
        Me.labFields.Name = GetETString(213145)
        Me.labFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labFields.Size = New System.Drawing.Size(264, 17)
        Me.labFields.TabIndex = 20
        Me.labFields.Text = GetETString(244408)
        Me.labFields.Visible = False
        '
        'FieldGrid
        '
        Me.FieldGrid.AllowUserToAddRows = False
        Me.FieldGrid.AllowUserToDeleteRows = False
        Me.FieldGrid.AllowUserToResizeRows = False
        Me.FieldGrid.ColumnHeadersHeight = 20
        Me.FieldGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.FieldGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ColumnCategory, Me.ColumnDigits, Me.ColumnDecimals})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font(GetETString(139952), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.FieldGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.FieldGrid.Location = New System.Drawing.Point(6, 54)
        Me.FieldGrid.MultiSelect = False
        Me.FieldGrid.Name = GetETString(210800)
        Me.FieldGrid.RowHeadersVisible = False
        Me.FieldGrid.RowTemplate.Height = 18
        Me.FieldGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldGrid.Size = New System.Drawing.Size(273, 140)
        Me.FieldGrid.TabIndex = 21
        Me.FieldGrid.Visible = False
        '
        'SpareColumnOne
        '
        Me.SpareColumnOne.HeaderText = GetETString(75831)
        Me.SpareColumnOne.Name = GetETString(210819)
        Me.SpareColumnOne.ReadOnly = True
        Me.SpareColumnOne.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SpareColumnOne.Width = 80
        '
        'SpareColumnTwo
        '
        Me.SpareColumnTwo.HeaderText = GetETString(210872)
        Me.SpareColumnTwo.Name = GetETString(210891)
        Me.SpareColumnTwo.ReadOnly = True
        Me.SpareColumnTwo.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SpareColumnTwo.Width = 150
        '
        'SpareColumnThree
        '
        Me.SpareColumnThree.HeaderText = GetETString(210944)
        Me.SpareColumnThree.Name = GetETString(210969)
        Me.SpareColumnThree.ReadOnly = True
        Me.SpareColumnThree.Visible = False
        Me.SpareColumnThree.Width = 80
        '
        'OptionsList
        '
        Me.OptionsList.Font = New System.Drawing.Font(GetETString(139952), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionsList.FormattingEnabled = True
        Me.OptionsList.ItemHeight = 12
        Me.OptionsList.Location = New System.Drawing.Point(110, 268)
        Me.OptionsList.Name = GetETString(211022)
        Me.OptionsList.Size = New System.Drawing.Size(43, 16)
        Me.OptionsList.TabIndex = 22
        Me.OptionsList.Visible = False
        '
        'FieldsList
        '
        Me.FieldsList.Font = New System.Drawing.Font(GetETString(139952), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldsList.FormattingEnabled = True
        Me.FieldsList.ItemHeight = 12
        Me.FieldsList.Location = New System.Drawing.Point(110, 291)
        Me.FieldsList.Name = GetETString(211043)
        Me.FieldsList.Size = New System.Drawing.Size(43, 16)
        Me.FieldsList.TabIndex = 23
        Me.FieldsList.Visible = False
        '
        'ColumnName
        '
        Me.ColumnName.HeaderText = GetETString(168918)
        Me.ColumnName.MaxInputLength = 50
        Me.ColumnName.Name = GetETString(211077)
        Me.ColumnName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnCategory
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ColumnCategory.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColumnCategory.HeaderText = GetETString(102097)
        Me.ColumnCategory.Name = GetETString(211062)
        Me.ColumnCategory.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnCategory.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnCategory.Width = 50
        '
        'ColumnDigits
        '
        Me.ColumnDigits.FillWeight = 80.0!
        Me.ColumnDigits.HeaderText = GetETString(55185)
        Me.ColumnDigits.MaxInputLength = 3
        Me.ColumnDigits.Name = GetETString(213302)
        Me.ColumnDigits.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnDigits.Width = 50
        '
        'ColumnDecimals
        '
        Me.ColumnDecimals.HeaderText = GetETString(54878)
        Me.ColumnDecimals.MaxInputLength = 2
        Me.ColumnDecimals.Name = GetETString(225430)
        Me.ColumnDecimals.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnDecimals.Width = 50
        '
        'GenerateWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.OptionsList)
        Me.Controls.Add(Me.FieldsList)
        Me.Controls.Add(Me.Wizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = GetETString(244465)
        Me.Text = GetETString(244494)
        Me.Wizard.ResumeLayout(False)
        Me.SourcePage.ResumeLayout(False)
        Me.SourcePage.PerformLayout()
        Me.ReferenceGroup.ResumeLayout(False)
        Me.ReferenceGroup.PerformLayout()
        Me.FieldsPage.ResumeLayout(False)
        Me.FieldsPage.PerformLayout()
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard As NorlaTro.Wizard
    Friend WithEvents SourcePage As NorlaTro.WizardPage
    Friend WithEvents SpareColumnOne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpareColumnTwo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpareColumnThree As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
    Public WithEvents IntroLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsPage As NorlaTro.WizardPage
    Public WithEvents labFields As System.Windows.Forms.Label
    Friend WithEvents FieldGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OptionsList As System.Windows.Forms.ListBox
    Friend WithEvents FieldsList As System.Windows.Forms.ListBox
    Friend WithEvents TypeCombo As System.Windows.Forms.ComboBox
    Public WithEvents ShapeLabel As System.Windows.Forms.Label
    Public WithEvents cmdSource As System.Windows.Forms.Button
    Public WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents ReferenceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ReferenceButton As System.Windows.Forms.Button
    Friend WithEvents ReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents CloseCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents AttachCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnCategory As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDigits As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDecimals As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
