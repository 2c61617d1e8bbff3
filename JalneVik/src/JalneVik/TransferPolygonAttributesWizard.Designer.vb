Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransferPolygonAttributesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TransferPolygonAttributesWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MainWizard = New NorlaTro.Wizard()
        Me.LayerPage = New NorlaTro.WizardPage()
        Me.SecondLayerCombo = New System.Windows.Forms.ComboBox()
        Me.ResultLayerLabel = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.FirstLayerCombo = New System.Windows.Forms.ComboBox()
        Me.SecondLayerLabel = New System.Windows.Forms.Label()
        Me.FirstLayerLabel = New System.Windows.Forms.Label()
        Me.FieldPage = New NorlaTro.WizardPage()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.SelectedFieldsList = New System.Windows.Forms.ListBox()
        Me.AvailableFieldsList = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AttributePage = New NorlaTro.WizardPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AttributeGrid = New System.Windows.Forms.DataGridView()
        Me.FieldNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HiddenKeyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CellSmallDropDown = New System.Windows.Forms.ListBox()
        Me.CellDropDown = New System.Windows.Forms.ListBox()
        Me.ListFieldNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ListFieldValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ListHiddenKeyColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.FieldPage.SuspendLayout()
        Me.AttributePage.SuspendLayout()
        CType(Me.AttributeGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.FieldPage)
        Me.MainWizard.Controls.Add(Me.AttributePage)
        Me.MainWizard.HelpTitle = "Transfer Polygon Information"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.FieldPage)
        Me.MainWizard.Pages.Add(Me.AttributePage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.SecondLayerCombo)
        Me.LayerPage.Controls.Add(Me.ResultLayerLabel)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.FirstLayerCombo)
        Me.LayerPage.Controls.Add(Me.SecondLayerLabel)
        Me.LayerPage.Controls.Add(Me.FirstLayerLabel)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "HelpPage1"
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'SecondLayerCombo
        '
        Me.SecondLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.SecondLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecondLayerCombo.Location = New System.Drawing.Point(18, 107)
        Me.SecondLayerCombo.Name = "cmbLay1"
        Me.SecondLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLayerCombo.Size = New System.Drawing.Size(251, 22)
        Me.SecondLayerCombo.TabIndex = 21
        Me.SecondLayerCombo.Visible = False
        '
        'ResultLayerLabel
        '
        Me.ResultLayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLayerLabel.Location = New System.Drawing.Point(15, 87)
        Me.ResultLayerLabel.Name = "labS2"
        Me.ResultLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLayerLabel.Size = New System.Drawing.Size(177, 17)
        Me.ResultLayerLabel.TabIndex = 20
        Me.ResultLayerLabel.Text = "(2) Select transfer shapefile:"
        Me.ResultLayerLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 163)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 163)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'FirstLayerCombo
        '
        Me.FirstLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.FirstLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.FirstLayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FirstLayerCombo.Location = New System.Drawing.Point(18, 45)
        Me.FirstLayerCombo.Name = "cmbLay"
        Me.FirstLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FirstLayerCombo.Size = New System.Drawing.Size(251, 22)
        Me.FirstLayerCombo.TabIndex = 17
        '
        'SecondLayerLabel
        '
        Me.SecondLayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SecondLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SecondLayerLabel.Location = New System.Drawing.Point(15, 143)
        Me.SecondLayerLabel.Name = "labS1"
        Me.SecondLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLayerLabel.Size = New System.Drawing.Size(254, 17)
        Me.SecondLayerLabel.TabIndex = 16
        Me.SecondLayerLabel.Text = "(3) Select location and name of new shapefile: "
        Me.SecondLayerLabel.Visible = False
        '
        'FirstLayerLabel
        '
        Me.FirstLayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FirstLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FirstLayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FirstLayerLabel.Location = New System.Drawing.Point(15, 25)
        Me.FirstLayerLabel.Name = "labS0"
        Me.FirstLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FirstLayerLabel.Size = New System.Drawing.Size(177, 17)
        Me.FirstLayerLabel.TabIndex = 15
        Me.FirstLayerLabel.Text = "(1) Select source shapefile:"
        '
        'FieldPage
        '
        Me.FieldPage.BackEnabled = True
        Me.FieldPage.Controls.Add(Me.RemoveButton)
        Me.FieldPage.Controls.Add(Me.AddButton)
        Me.FieldPage.Controls.Add(Me.SelectedFieldsList)
        Me.FieldPage.Controls.Add(Me.AvailableFieldsList)
        Me.FieldPage.Controls.Add(Me.Label2)
        Me.FieldPage.FinishEnabled = True
        Me.FieldPage.HelpText = "HelpPage1"
        Me.FieldPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldPage.Name = "WizardPage2"
        Me.FieldPage.NextEnabled = False
        Me.FieldPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldPage.TabIndex = 22
        Me.FieldPage.TabStop = False
        '
        'RemoveButton
        '
        Me.RemoveButton.BackColor = System.Drawing.SystemColors.Control
        Me.RemoveButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RemoveButton.Enabled = False
        Me.RemoveButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RemoveButton.Location = New System.Drawing.Point(130, 122)
        Me.RemoveButton.Name = "cmd1"
        Me.RemoveButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RemoveButton.Size = New System.Drawing.Size(25, 22)
        Me.RemoveButton.TabIndex = 26
        Me.RemoveButton.Text = "<<"
        Me.RemoveButton.UseVisualStyleBackColor = False
        '
        'AddButton
        '
        Me.AddButton.BackColor = System.Drawing.SystemColors.Control
        Me.AddButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddButton.Enabled = False
        Me.AddButton.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddButton.Location = New System.Drawing.Point(130, 90)
        Me.AddButton.Name = "cmd0"
        Me.AddButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddButton.Size = New System.Drawing.Size(25, 22)
        Me.AddButton.TabIndex = 25
        Me.AddButton.Text = ">>"
        Me.AddButton.UseVisualStyleBackColor = False
        '
        'SelectedFieldsList
        '
        Me.SelectedFieldsList.BackColor = System.Drawing.SystemColors.Window
        Me.SelectedFieldsList.Cursor = System.Windows.Forms.Cursors.Default
        Me.SelectedFieldsList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectedFieldsList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SelectedFieldsList.ItemHeight = 14
        Me.SelectedFieldsList.Location = New System.Drawing.Point(159, 58)
        Me.SelectedFieldsList.Name = "lst2"
        Me.SelectedFieldsList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SelectedFieldsList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SelectedFieldsList.Size = New System.Drawing.Size(113, 116)
        Me.SelectedFieldsList.TabIndex = 24
        '
        'AvailableFieldsList
        '
        Me.AvailableFieldsList.BackColor = System.Drawing.SystemColors.Window
        Me.AvailableFieldsList.Cursor = System.Windows.Forms.Cursors.Default
        Me.AvailableFieldsList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AvailableFieldsList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AvailableFieldsList.ItemHeight = 14
        Me.AvailableFieldsList.Location = New System.Drawing.Point(13, 58)
        Me.AvailableFieldsList.Name = "lst1"
        Me.AvailableFieldsList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AvailableFieldsList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.AvailableFieldsList.Size = New System.Drawing.Size(113, 116)
        Me.AvailableFieldsList.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Choose source field(s) to transfer:"
        '
        'AttributePage
        '
        Me.AttributePage.BackEnabled = True
        Me.AttributePage.Controls.Add(Me.Label3)
        Me.AttributePage.Controls.Add(Me.AttributeGrid)
        Me.AttributePage.FinishEnabled = False
        Me.AttributePage.HelpText = "HelpPage3"
        Me.AttributePage.Location = New System.Drawing.Point(0, 50)
        Me.AttributePage.Name = "WizardPage3"
        Me.AttributePage.NextEnabled = False
        Me.AttributePage.Size = New System.Drawing.Size(285, 200)
        Me.AttributePage.TabIndex = 23
        Me.AttributePage.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(264, 17)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Map each selected field to target field of new shapefile:"
        '
        'AttributeGrid
        '
        Me.AttributeGrid.AllowUserToAddRows = False
        Me.AttributeGrid.AllowUserToDeleteRows = False
        Me.AttributeGrid.AllowUserToResizeRows = False
        Me.AttributeGrid.ColumnHeadersHeight = 20
        Me.AttributeGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.AttributeGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FieldNameColumn, Me.FieldValueColumn, Me.HiddenKeyColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AttributeGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.AttributeGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.AttributeGrid.Location = New System.Drawing.Point(6, 42)
        Me.AttributeGrid.MultiSelect = False
        Me.AttributeGrid.Name = "DataGridView1"
        Me.AttributeGrid.RowHeadersVisible = False
        Me.AttributeGrid.RowTemplate.Height = 18
        Me.AttributeGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AttributeGrid.Size = New System.Drawing.Size(273, 140)
        Me.AttributeGrid.TabIndex = 19
        '
        'FieldNameColumn
        '
        Me.FieldNameColumn.HeaderText = "Source Field"
        Me.FieldNameColumn.Name = "Field"
        Me.FieldNameColumn.ReadOnly = True
        Me.FieldNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FieldNameColumn.Width = 80
        '
        'FieldValueColumn
        '
        Me.FieldValueColumn.HeaderText = "Transfer Field"
        Me.FieldValueColumn.Name = "PairedField"
        Me.FieldValueColumn.ReadOnly = True
        Me.FieldValueColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FieldValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FieldValueColumn.Width = 170
        '
        'HiddenKeyColumn
        '
        Me.HiddenKeyColumn.HeaderText = "Type"
        Me.HiddenKeyColumn.Name = "Column3"
        Me.HiddenKeyColumn.ReadOnly = True
        Me.HiddenKeyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.HiddenKeyColumn.Visible = False
        Me.HiddenKeyColumn.Width = 80
        '
        'CellSmallDropDown
        '
        Me.CellSmallDropDown.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CellSmallDropDown.FormattingEnabled = True
        Me.CellSmallDropDown.ItemHeight = 12
        Me.CellSmallDropDown.Location = New System.Drawing.Point(107, 285)
        Me.CellSmallDropDown.Name = "lstValues"
        Me.CellSmallDropDown.Size = New System.Drawing.Size(43, 16)
        Me.CellSmallDropDown.TabIndex = 21
        Me.CellSmallDropDown.Visible = False
        '
        'CellDropDown
        '
        Me.CellDropDown.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CellDropDown.FormattingEnabled = True
        Me.CellDropDown.ItemHeight = 12
        Me.CellDropDown.Location = New System.Drawing.Point(107, 262)
        Me.CellDropDown.Name = "lstFields"
        Me.CellDropDown.Size = New System.Drawing.Size(43, 16)
        Me.CellDropDown.TabIndex = 20
        Me.CellDropDown.Visible = False
        '
        'ListFieldNameColumn
        '
        Me.ListFieldNameColumn.HeaderText = "Source Field"
        Me.ListFieldNameColumn.Name = "DataGridViewTextBoxColumn1"
        Me.ListFieldNameColumn.ReadOnly = True
        Me.ListFieldNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ListFieldNameColumn.Width = 80
        '
        'ListFieldValueColumn
        '
        Me.ListFieldValueColumn.HeaderText = "Transfer Field"
        Me.ListFieldValueColumn.Name = "DataGridViewTextBoxColumn2"
        Me.ListFieldValueColumn.ReadOnly = True
        Me.ListFieldValueColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ListFieldValueColumn.Width = 150
        '
        'ListHiddenKeyColumn
        '
        Me.ListHiddenKeyColumn.HeaderText = "Type"
        Me.ListHiddenKeyColumn.Name = "DataGridViewTextBoxColumn3"
        Me.ListHiddenKeyColumn.ReadOnly = True
        Me.ListHiddenKeyColumn.Visible = False
        Me.ListHiddenKeyColumn.Width = 80
        '
        'TransferPolygonAttributesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.CellDropDown)
        Me.Controls.Add(Me.CellSmallDropDown)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "TransferPolygonAttributesWizard"
        Me.Text = "Transfer Polygon Information"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.FieldPage.ResumeLayout(False)
        Me.AttributePage.ResumeLayout(False)
        CType(Me.AttributeGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents FieldPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents FirstLayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents SecondLayerLabel As System.Windows.Forms.Label
    Public WithEvents FirstLayerLabel As System.Windows.Forms.Label
    Friend WithEvents AttributePage As NorlaTro.WizardPage
    Friend WithEvents AttributeGrid As System.Windows.Forms.DataGridView
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents RemoveButton As System.Windows.Forms.Button
    Public WithEvents AddButton As System.Windows.Forms.Button
    Public WithEvents SelectedFieldsList As System.Windows.Forms.ListBox
    Public WithEvents AvailableFieldsList As System.Windows.Forms.ListBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CellDropDown As System.Windows.Forms.ListBox
    Friend WithEvents ListFieldNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListFieldValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListHiddenKeyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CellSmallDropDown As System.Windows.Forms.ListBox
    Public WithEvents ResultLayerLabel As System.Windows.Forms.Label
    Public WithEvents SecondLayerCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FieldNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HiddenKeyColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
