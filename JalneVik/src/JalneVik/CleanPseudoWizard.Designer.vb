Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanPseudoWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanPseudoWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.FieldPicker = New System.Windows.Forms.ListBox
        Me.OptionsList = New System.Windows.Forms.ListBox
        Me.ListItemColumnDefinition = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ListItemValueColumnDefinition = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ListItemHiddenColumnDefinition = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.FieldsPage = New NorlaTro.WizardPage
        Me.cmd1 = New System.Windows.Forms.Button
        Me.cmd0 = New System.Windows.Forms.Button
        Me.lst2 = New System.Windows.Forms.ListBox
        Me.lst1 = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MappingPage = New NorlaTro.WizardPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.MappingGrid = New System.Windows.Forms.DataGridView
        Me.FieldNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FieldTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PairedFieldColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.FieldsPage.SuspendLayout()
        Me.MappingPage.SuspendLayout()
        CType(Me.MappingGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FieldPicker
        '
        Me.FieldPicker.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldPicker.FormattingEnabled = True
        Me.FieldPicker.ItemHeight = 12
        Me.FieldPicker.Location = New System.Drawing.Point(107, 291)
        Me.FieldPicker.Name = "FieldPicker"
        Me.FieldPicker.Size = New System.Drawing.Size(43, 16)
        Me.FieldPicker.TabIndex = 21
        Me.FieldPicker.Visible = False
        '
        'OptionsList
        '
        Me.OptionsList.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionsList.FormattingEnabled = True
        Me.OptionsList.ItemHeight = 12
        Me.OptionsList.Location = New System.Drawing.Point(107, 268)
        Me.OptionsList.Name = "OptionsList"
        Me.OptionsList.Size = New System.Drawing.Size(43, 16)
        Me.OptionsList.TabIndex = 20
        Me.OptionsList.Visible = False
        '
        'ListItemColumnDefinition
        '
        Me.ListItemColumnDefinition.HeaderText = "Field"
        Me.ListItemColumnDefinition.Name = "ListItemColumnDefinition"
        Me.ListItemColumnDefinition.ReadOnly = True
        Me.ListItemColumnDefinition.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ListItemColumnDefinition.Width = 80
        '
        'ListItemValueColumnDefinition
        '
        Me.ListItemValueColumnDefinition.HeaderText = "Pseudo"
        Me.ListItemValueColumnDefinition.Name = "ListItemValueColumnDefinition"
        Me.ListItemValueColumnDefinition.ReadOnly = True
        Me.ListItemValueColumnDefinition.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ListItemValueColumnDefinition.Width = 150
        '
        'ListItemHiddenColumnDefinition
        '
        Me.ListItemHiddenColumnDefinition.HeaderText = "Paired"
        Me.ListItemHiddenColumnDefinition.Name = "ListItemHiddenColumnDefinition"
        Me.ListItemHiddenColumnDefinition.ReadOnly = True
        Me.ListItemHiddenColumnDefinition.Visible = False
        Me.ListItemHiddenColumnDefinition.Width = 80
        '
        'MainWizard
        '
        Me.MainWizard.AutoSize = True
        Me.MainWizard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.FieldsPage)
        Me.MainWizard.Controls.Add(Me.MappingPage)
        Me.MainWizard.HelpTitle = "Identify Fields"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.FieldsPage)
        Me.MainWizard.Pages.Add(Me.MappingPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "Select layer with mixed pseudo objects"
        Me.LayerPage.Location = New System.Drawing.Point(0, 40)
        Me.LayerPage.Name = "LayerPage"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.PageScaled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Resulting pseudofields:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select layer with pseudofields:"
        '
        'FieldsPage
        '
        Me.FieldsPage.BackEnabled = True
        Me.FieldsPage.Controls.Add(Me.cmd1)
        Me.FieldsPage.Controls.Add(Me.cmd0)
        Me.FieldsPage.Controls.Add(Me.lst2)
        Me.FieldsPage.Controls.Add(Me.lst1)
        Me.FieldsPage.Controls.Add(Me.Label2)
        Me.FieldsPage.FinishEnabled = True
        Me.FieldsPage.HelpText = "Select layer with mixed pseudo objects"
        Me.FieldsPage.Location = New System.Drawing.Point(0, 40)
        Me.FieldsPage.Name = "FieldsPage"
        Me.FieldsPage.NextEnabled = False
        Me.FieldsPage.PageScaled = False
        Me.FieldsPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldsPage.TabIndex = 22
        Me.FieldsPage.TabStop = False
        '
        'cmd1
        '
        Me.cmd1.BackColor = System.Drawing.SystemColors.Control
        Me.cmd1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd1.Enabled = False
        Me.cmd1.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd1.Location = New System.Drawing.Point(130, 122)
        Me.cmd1.Name = "cmd1"
        Me.cmd1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd1.Size = New System.Drawing.Size(25, 22)
        Me.cmd1.TabIndex = 26
        Me.cmd1.Text = ">"
        Me.cmd1.UseVisualStyleBackColor = False
        '
        'cmd0
        '
        Me.cmd0.BackColor = System.Drawing.SystemColors.Control
        Me.cmd0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd0.Enabled = False
        Me.cmd0.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd0.Location = New System.Drawing.Point(130, 90)
        Me.cmd0.Name = "cmd0"
        Me.cmd0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd0.Size = New System.Drawing.Size(25, 22)
        Me.cmd0.TabIndex = 25
        Me.cmd0.Text = "<"
        Me.cmd0.UseVisualStyleBackColor = False
        '
        'lst2
        '
        Me.lst2.BackColor = System.Drawing.SystemColors.Window
        Me.lst2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lst2.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst2.ItemHeight = 14
        Me.lst2.Location = New System.Drawing.Point(159, 58)
        Me.lst2.Name = "lst2"
        Me.lst2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lst2.Size = New System.Drawing.Size(113, 116)
        Me.lst2.TabIndex = 24
        '
        'lst1
        '
        Me.lst1.BackColor = System.Drawing.SystemColors.Window
        Me.lst1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lst1.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst1.ItemHeight = 14
        Me.lst1.Location = New System.Drawing.Point(13, 58)
        Me.lst1.Name = "lst1"
        Me.lst1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lst1.Size = New System.Drawing.Size(113, 116)
        Me.lst1.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Select fields to be cleaned:"
        '
        'MappingPage
        '
        Me.MappingPage.BackEnabled = True
        Me.MappingPage.Controls.Add(Me.Label3)
        Me.MappingPage.Controls.Add(Me.MappingGrid)
        Me.MappingPage.FinishEnabled = False
        Me.MappingPage.HelpText = "Specify pseudofields for each field"
        Me.MappingPage.Location = New System.Drawing.Point(0, 40)
        Me.MappingPage.Name = "MappingPage"
        Me.MappingPage.NextEnabled = False
        Me.MappingPage.PageScaled = False
        Me.MappingPage.Size = New System.Drawing.Size(285, 200)
        Me.MappingPage.TabIndex = 23
        Me.MappingPage.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial Unicode MS", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(264, 17)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Specify pseudofield for each selected field:"
        '
        'MappingGrid
        '
        Me.MappingGrid.AllowUserToAddRows = False
        Me.MappingGrid.AllowUserToDeleteRows = False
        Me.MappingGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MappingGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FieldNameColumn, Me.FieldTypeColumn, Me.PairedFieldColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Courier New", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MappingGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.MappingGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.MappingGrid.Location = New System.Drawing.Point(6, 42)
        Me.MappingGrid.MaximumSize = New System.Drawing.Size(273, 140)
        Me.MappingGrid.MinimumSize = New System.Drawing.Size(273, 140)
        Me.MappingGrid.Name = "MappingGrid"
        Me.MappingGrid.RowHeadersVisible = False
        Me.MappingGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.MappingGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.MappingGrid.ShowRowErrors = False
        Me.MappingGrid.Size = New System.Drawing.Size(273, 140)
        Me.MappingGrid.TabIndex = 19
        '
        'FieldNameColumn
        '
        Me.FieldNameColumn.HeaderText = "Field"
        Me.FieldNameColumn.Name = "FieldNameColumn"
        Me.FieldNameColumn.ReadOnly = True
        Me.FieldNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldNameColumn.Width = 80
        '
        'FieldTypeColumn
        '
        Me.FieldTypeColumn.HeaderText = "Pseudo"
        Me.FieldTypeColumn.Name = "FieldTypeColumn"
        Me.FieldTypeColumn.ReadOnly = True
        Me.FieldTypeColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FieldTypeColumn.Width = 170
        '
        'PairedFieldColumn
        '
        Me.PairedFieldColumn.HeaderText = "Paired"
        Me.PairedFieldColumn.Name = "PairedFieldColumn"
        Me.PairedFieldColumn.ReadOnly = True
        Me.PairedFieldColumn.Visible = False
        Me.PairedFieldColumn.Width = 80
        '
        'CleanPseudoWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.OptionsList)
        Me.Controls.Add(Me.FieldPicker)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "CleanPseudoWizard"
        Me.Text = "Clean pseudoobjects"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.FieldsPage.ResumeLayout(False)
        Me.MappingPage.ResumeLayout(False)
        CType(Me.MappingGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents FieldsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents MappingPage As NorlaTro.WizardPage
    Friend WithEvents MappingGrid As System.Windows.Forms.DataGridView
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents cmd1 As System.Windows.Forms.Button
    Public WithEvents cmd0 As System.Windows.Forms.Button
    Public WithEvents lst2 As System.Windows.Forms.ListBox
    Public WithEvents lst1 As System.Windows.Forms.ListBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OptionsList As System.Windows.Forms.ListBox
    Friend WithEvents ListItemColumnDefinition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListItemValueColumnDefinition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListItemHiddenColumnDefinition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldPicker As System.Windows.Forms.ListBox
    Friend WithEvents FieldNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedFieldColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
