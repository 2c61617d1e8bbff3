Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitPolylineWizard
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplitPolylineWizard))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.LayerHeadingLabel = New System.Windows.Forms.Label
        Me.TolerancePage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox
        Me.ToleranceLabel = New System.Windows.Forms.Label
        Me.TargetLayerComboBox = New System.Windows.Forms.ComboBox
        Me.TargetHeadingLabel = New System.Windows.Forms.Label
        Me.FieldsPage = New NorlaTro.WizardPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.FieldGrid = New System.Windows.Forms.DataGridView
        Me.ColumnFieldName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnFieldValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PairedFieldColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OptionNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OptionValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OptionPairColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OptionsListBox = New System.Windows.Forms.ListBox
        Me.FieldsListBox = New System.Windows.Forms.ListBox
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.TolerancePage.SuspendLayout()
        Me.FieldsPage.SuspendLayout()
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.TolerancePage)
        Me.MainWizard.Controls.Add(Me.FieldsPage)
        Me.MainWizard.HelpTitle = ResourceLoader.GetString(298981)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = ResourceLoader.GetString(202133)
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.TolerancePage)
        Me.MainWizard.Pages.Add(Me.FieldsPage)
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
        Me.LayerPage.Controls.Add(Me.LayerPromptLabel)
        Me.LayerPage.Controls.Add(Me.LayerHeadingLabel)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = ResourceLoader.GetString(210451)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = ResourceLoader.GetString(202320)
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(ResourceLoader.GetString(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
        Me.cmdResultShape.Name = ResourceLoader.GetString(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = ResourceLoader.GetString(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 26
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = ResourceLoader.GetString(202699)
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 25
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 105)
        Me.LayerPromptLabel.Name = ResourceLoader.GetString(202639)
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(254, 17)
        Me.LayerPromptLabel.TabIndex = 24
        Me.LayerPromptLabel.Text = ResourceLoader.GetString(204739)
        Me.LayerPromptLabel.Visible = False
        '
        'LayerHeadingLabel
        '
        Me.LayerHeadingLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerHeadingLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerHeadingLabel.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerHeadingLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerHeadingLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerHeadingLabel.Name = ResourceLoader.GetString(202712)
        Me.LayerHeadingLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerHeadingLabel.Size = New System.Drawing.Size(213, 17)
        Me.LayerHeadingLabel.TabIndex = 23
        Me.LayerHeadingLabel.Text = ResourceLoader.GetString(297673)
        '
        'TolerancePage
        '
        Me.TolerancePage.BackEnabled = True
        Me.TolerancePage.Controls.Add(Me.UnitsLabel)
        Me.TolerancePage.Controls.Add(Me.ToleranceTextBox)
        Me.TolerancePage.Controls.Add(Me.ToleranceLabel)
        Me.TolerancePage.Controls.Add(Me.TargetLayerComboBox)
        Me.TolerancePage.Controls.Add(Me.TargetHeadingLabel)
        Me.TolerancePage.FinishEnabled = False
        Me.TolerancePage.HelpText = ResourceLoader.GetString(210676)
        Me.TolerancePage.Location = New System.Drawing.Point(0, 50)
        Me.TolerancePage.Name = ResourceLoader.GetString(202774)
        Me.TolerancePage.NextEnabled = False
        Me.TolerancePage.Size = New System.Drawing.Size(285, 200)
        Me.TolerancePage.TabIndex = 23
        Me.TolerancePage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(136, 143)
        Me.UnitsLabel.Name = ResourceLoader.GetString(203077)
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 34
        Me.UnitsLabel.Text = ResourceLoader.GetString(130108)
        Me.UnitsLabel.Visible = False
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(15, 140)
        Me.ToleranceTextBox.Name = ResourceLoader.GetString(203094)
        Me.ToleranceTextBox.Size = New System.Drawing.Size(115, 20)
        Me.ToleranceTextBox.TabIndex = 33
        Me.ToleranceTextBox.Visible = False
        '
        'ToleranceLabel
        '
        Me.ToleranceLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ToleranceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ToleranceLabel.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToleranceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToleranceLabel.Location = New System.Drawing.Point(15, 105)
        Me.ToleranceLabel.Name = ResourceLoader.GetString(208061)
        Me.ToleranceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToleranceLabel.Size = New System.Drawing.Size(254, 17)
        Me.ToleranceLabel.TabIndex = 32
        Me.ToleranceLabel.Text = ResourceLoader.GetString(270853)
        Me.ToleranceLabel.Visible = False
        '
        'TargetLayerComboBox
        '
        Me.TargetLayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.TargetLayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetLayerComboBox.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetLayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TargetLayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.TargetLayerComboBox.Name = ResourceLoader.GetString(202624)
        Me.TargetLayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetLayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.TargetLayerComboBox.TabIndex = 31
        '
        'TargetHeadingLabel
        '
        Me.TargetHeadingLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TargetHeadingLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetHeadingLabel.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetHeadingLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TargetHeadingLabel.Location = New System.Drawing.Point(15, 25)
        Me.TargetHeadingLabel.Name = ResourceLoader.GetString(202910)
        Me.TargetHeadingLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetHeadingLabel.Size = New System.Drawing.Size(254, 17)
        Me.TargetHeadingLabel.TabIndex = 30
        Me.TargetHeadingLabel.Text = ResourceLoader.GetString(299034)
        '
        'FieldsPage
        '
        Me.FieldsPage.BackEnabled = False
        Me.FieldsPage.Controls.Add(Me.Label3)
        Me.FieldsPage.Controls.Add(Me.FieldGrid)
        Me.FieldsPage.FinishEnabled = False
        Me.FieldsPage.HelpText = ResourceLoader.GetString(210676)
        Me.FieldsPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldsPage.Name = ResourceLoader.GetString(212366)
        Me.FieldsPage.NextEnabled = False
        Me.FieldsPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldsPage.TabIndex = 24
        Me.FieldsPage.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font(ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 18)
        Me.Label3.Name = ResourceLoader.GetString(136190)
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(264, 17)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = ResourceLoader.GetString(210705)
        '
        'FieldGrid
        '
        Me.FieldGrid.AllowUserToAddRows = False
        Me.FieldGrid.AllowUserToDeleteRows = False
        Me.FieldGrid.AllowUserToResizeRows = False
        Me.FieldGrid.ColumnHeadersHeight = 20
        Me.FieldGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.FieldGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnFieldName, Me.ColumnFieldValue, Me.PairedFieldColumn})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font(ResourceLoader.GetString(139952), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldGrid.DefaultCellStyle = DataGridViewCellStyle4
        Me.FieldGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.FieldGrid.Location = New System.Drawing.Point(6, 42)
        Me.FieldGrid.MultiSelect = False
        Me.FieldGrid.Name = ResourceLoader.GetString(210800)
        Me.FieldGrid.RowHeadersVisible = False
        Me.FieldGrid.RowTemplate.Height = 18
        Me.FieldGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldGrid.Size = New System.Drawing.Size(273, 140)
        Me.FieldGrid.TabIndex = 21
        '
        'ColumnFieldName
        '
        Me.ColumnFieldName.HeaderText = ResourceLoader.GetString(75831)
        Me.ColumnFieldName.Name = ResourceLoader.GetString(211062)
        Me.ColumnFieldName.ReadOnly = True
        Me.ColumnFieldName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnFieldName.Width = 80
        '
        'ColumnFieldValue
        '
        Me.ColumnFieldValue.HeaderText = ResourceLoader.GetString(210872)
        Me.ColumnFieldValue.Name = ResourceLoader.GetString(211077)
        Me.ColumnFieldValue.ReadOnly = True
        Me.ColumnFieldValue.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnFieldValue.Width = 170
        '
        'PairedFieldColumn
        '
        Me.PairedFieldColumn.HeaderText = ResourceLoader.GetString(210944)
        Me.PairedFieldColumn.Name = ResourceLoader.GetString(211092)
        Me.PairedFieldColumn.ReadOnly = True
        Me.PairedFieldColumn.Visible = False
        Me.PairedFieldColumn.Width = 80
        '
        'OptionNameColumn
        '
        Me.OptionNameColumn.HeaderText = ResourceLoader.GetString(75831)
        Me.OptionNameColumn.Name = ResourceLoader.GetString(210819)
        Me.OptionNameColumn.ReadOnly = True
        Me.OptionNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OptionNameColumn.Width = 80
        '
        'OptionValueColumn
        '
        Me.OptionValueColumn.HeaderText = ResourceLoader.GetString(210872)
        Me.OptionValueColumn.Name = ResourceLoader.GetString(210891)
        Me.OptionValueColumn.ReadOnly = True
        Me.OptionValueColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OptionValueColumn.Width = 150
        '
        'OptionPairColumn
        '
        Me.OptionPairColumn.HeaderText = ResourceLoader.GetString(210944)
        Me.OptionPairColumn.Name = ResourceLoader.GetString(210969)
        Me.OptionPairColumn.ReadOnly = True
        Me.OptionPairColumn.Visible = False
        Me.OptionPairColumn.Width = 80
        '
        'OptionsListBox
        '
        Me.OptionsListBox.Font = New System.Drawing.Font(ResourceLoader.GetString(139952), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionsListBox.FormattingEnabled = True
        Me.OptionsListBox.ItemHeight = 12
        Me.OptionsListBox.Location = New System.Drawing.Point(110, 268)
        Me.OptionsListBox.Name = ResourceLoader.GetString(211022)
        Me.OptionsListBox.Size = New System.Drawing.Size(43, 16)
        Me.OptionsListBox.TabIndex = 22
        Me.OptionsListBox.Visible = False
        '
        'FieldsListBox
        '
        Me.FieldsListBox.Font = New System.Drawing.Font(ResourceLoader.GetString(139952), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldsListBox.FormattingEnabled = True
        Me.FieldsListBox.ItemHeight = 12
        Me.FieldsListBox.Location = New System.Drawing.Point(110, 291)
        Me.FieldsListBox.Name = ResourceLoader.GetString(211043)
        Me.FieldsListBox.Size = New System.Drawing.Size(43, 16)
        Me.FieldsListBox.TabIndex = 23
        Me.FieldsListBox.Visible = False
        '
        'SplitPolylineWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.OptionsListBox)
        Me.Controls.Add(Me.FieldsListBox)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = ResourceLoader.GetString(299131)
        Me.Text = ResourceLoader.GetString(299170)
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.TolerancePage.ResumeLayout(False)
        Me.TolerancePage.PerformLayout()
        Me.FieldsPage.ResumeLayout(False)
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents TolerancePage As NorlaTro.WizardPage
    Friend WithEvents OptionNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptionValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptionPairColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Public WithEvents LayerHeadingLabel As System.Windows.Forms.Label
    Public WithEvents TargetLayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents TargetHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsPage As NorlaTro.WizardPage
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FieldGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnFieldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFieldValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedFieldColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents ToleranceLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OptionsListBox As System.Windows.Forms.ListBox
    Friend WithEvents FieldsListBox As System.Windows.Forms.ListBox
#End Region
End Class
End Namespace
