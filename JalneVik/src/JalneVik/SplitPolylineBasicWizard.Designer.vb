Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitPolylineBasicWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplitPolylineBasicWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.SelectionCheck = New System.Windows.Forms.CheckBox
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.VEOption = New System.Windows.Forms.RadioButton
        Me.EqualOption = New System.Windows.Forms.RadioButton
        Me.LengthTextBox = New System.Windows.Forms.TextBox
        Me.SegmentsTextBox = New System.Windows.Forms.TextBox
        Me.VerticesTextBox = New System.Windows.Forms.TextBox
        Me.LengthOption = New System.Windows.Forms.RadioButton
        Me.SegmentsOption = New System.Windows.Forms.RadioButton
        Me.VerticesOption = New System.Windows.Forms.RadioButton
        Me.AllOption = New System.Windows.Forms.RadioButton
        Me.labS2 = New System.Windows.Forms.Label
        Me.FieldMappingPage = New NorlaTro.WizardPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.FieldGrid = New System.Windows.Forms.DataGridView
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TargetColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.HiddenTargetColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ChoiceListBox = New System.Windows.Forms.ListBox
        Me.OtherFieldsListBox = New System.Windows.Forms.ListBox
        Me.FieldColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.HiddenValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.FieldMappingPage.SuspendLayout()
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.Controls.Add(Me.FieldMappingPage)
        Me.MainWizard.HelpTitle = "Merge polyline layers"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Pages.Add(Me.FieldMappingPage)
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
        Me.LayerPage.HelpText = "A layer to split and a field with values to estimate density are mapped."
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "SelectArea"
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
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
        Me.cmdResultShape.Name = "cmdResultShape"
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
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 26
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 25
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 24
        Me.labS1.Text = "Result"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(213, 17)
        Me.labS0.TabIndex = 23
        Me.labS0.Text = "Select layer and fields"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.UnitsLabel)
        Me.OptionsPage.Controls.Add(Me.SelectionCheck)
        Me.OptionsPage.Controls.Add(Me.OptionsGroup)
        Me.OptionsPage.Controls.Add(Me.LengthTextBox)
        Me.OptionsPage.Controls.Add(Me.SegmentsTextBox)
        Me.OptionsPage.Controls.Add(Me.VerticesTextBox)
        Me.OptionsPage.Controls.Add(Me.LengthOption)
        Me.OptionsPage.Controls.Add(Me.SegmentsOption)
        Me.OptionsPage.Controls.Add(Me.VerticesOption)
        Me.OptionsPage.Controls.Add(Me.AllOption)
        Me.OptionsPage.Controls.Add(Me.labS2)
        Me.OptionsPage.FinishEnabled = False
        Me.OptionsPage.HelpText = "A layer to split and a field with values to estimate density are mapped."
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "splitbyWhat"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(226, 106)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 40
        Me.UnitsLabel.Text = "meters"
        Me.UnitsLabel.Visible = False
        '
        'SelectionCheck
        '
        Me.SelectionCheck.AutoSize = True
        Me.SelectionCheck.Location = New System.Drawing.Point(18, 175)
        Me.SelectionCheck.Name = "SelectionCheck"
        Me.SelectionCheck.Size = New System.Drawing.Size(152, 17)
        Me.SelectionCheck.TabIndex = 39
        Me.SelectionCheck.Text = "Only selected polylines:"
        Me.SelectionCheck.UseVisualStyleBackColor = True
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.VEOption)
        Me.OptionsGroup.Controls.Add(Me.EqualOption)
        Me.OptionsGroup.Location = New System.Drawing.Point(6, 129)
        Me.OptionsGroup.Name = "OptionsGroup"
        Me.OptionsGroup.Size = New System.Drawing.Size(273, 40)
        Me.OptionsGroup.TabIndex = 38
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Fuzzy tolerance"
        Me.OptionsGroup.Visible = False
        '
        'VEOption
        '
        Me.VEOption.AutoSize = True
        Me.VEOption.Checked = True
        Me.VEOption.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VEOption.Location = New System.Drawing.Point(121, 19)
        Me.VEOption.Name = "VEOption"
        Me.VEOption.Size = New System.Drawing.Size(142, 17)
        Me.VEOption.TabIndex = 2
        Me.VEOption.TabStop = True
        Me.VEOption.Text = "Current tolerance/100"
        Me.VEOption.UseVisualStyleBackColor = True
        '
        'EqualOption
        '
        Me.EqualOption.AutoSize = True
        Me.EqualOption.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EqualOption.Location = New System.Drawing.Point(12, 19)
        Me.EqualOption.Name = "EqualOption"
        Me.EqualOption.Size = New System.Drawing.Size(84, 17)
        Me.EqualOption.TabIndex = 0
        Me.EqualOption.TabStop = True
        Me.EqualOption.Text = "Custom value"
        Me.EqualOption.UseVisualStyleBackColor = True
        '
        'LengthTextBox
        '
        Me.LengthTextBox.Location = New System.Drawing.Point(128, 103)
        Me.LengthTextBox.Name = "LengthTextBox"
        Me.LengthTextBox.Size = New System.Drawing.Size(92, 20)
        Me.LengthTextBox.TabIndex = 37
        Me.LengthTextBox.Visible = False
        '
        'SegmentsTextBox
        '
        Me.SegmentsTextBox.Location = New System.Drawing.Point(177, 80)
        Me.SegmentsTextBox.Name = "SegmentsTextBox"
        Me.SegmentsTextBox.Size = New System.Drawing.Size(92, 20)
        Me.SegmentsTextBox.TabIndex = 36
        Me.SegmentsTextBox.Visible = False
        '
        'VerticesTextBox
        '
        Me.VerticesTextBox.Location = New System.Drawing.Point(177, 57)
        Me.VerticesTextBox.Name = "VerticesTextBox"
        Me.VerticesTextBox.Size = New System.Drawing.Size(92, 20)
        Me.VerticesTextBox.TabIndex = 35
        Me.VerticesTextBox.Visible = False
        '
        'LengthOption
        '
        Me.LengthOption.AutoSize = True
        Me.LengthOption.Location = New System.Drawing.Point(18, 104)
        Me.LengthOption.Name = "LengthOption"
        Me.LengthOption.Size = New System.Drawing.Size(104, 17)
        Me.LengthOption.TabIndex = 34
        Me.LengthOption.TabStop = True
        Me.LengthOption.Text = "At a constant length"
        Me.LengthOption.UseVisualStyleBackColor = True
        '
        'SegmentsOption
        '
        Me.SegmentsOption.AutoSize = True
        Me.SegmentsOption.Location = New System.Drawing.Point(18, 81)
        Me.SegmentsOption.Name = "SegmentsOption"
        Me.SegmentsOption.Size = New System.Drawing.Size(151, 17)
        Me.SegmentsOption.TabIndex = 33
        Me.SegmentsOption.TabStop = True
        Me.SegmentsOption.Text = "What to all the same value"
        Me.SegmentsOption.UseVisualStyleBackColor = True
        '
        'VerticesOption
        '
        Me.VerticesOption.AutoSize = True
        Me.VerticesOption.Location = New System.Drawing.Point(18, 58)
        Me.VerticesOption.Name = "VerticesOption"
        Me.VerticesOption.Size = New System.Drawing.Size(153, 17)
        Me.VerticesOption.TabIndex = 32
        Me.VerticesOption.TabStop = True
        Me.VerticesOption.Text = "Where the selected field change"
        Me.VerticesOption.UseVisualStyleBackColor = True
        '
        'AllOption
        '
        Me.AllOption.AutoSize = True
        Me.AllOption.Checked = True
        Me.AllOption.Location = New System.Drawing.Point(18, 35)
        Me.AllOption.Name = "AllOption"
        Me.AllOption.Size = New System.Drawing.Size(87, 17)
        Me.AllOption.TabIndex = 31
        Me.AllOption.TabStop = True
        Me.AllOption.Text = "At all junctions"
        Me.AllOption.UseVisualStyleBackColor = True
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 15)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 30
        Me.labS2.Text = "Where to split?"
        Me.labS2.Visible = False
        '
        'FieldMappingPage
        '
        Me.FieldMappingPage.BackEnabled = True
        Me.FieldMappingPage.Controls.Add(Me.Label3)
        Me.FieldMappingPage.Controls.Add(Me.FieldGrid)
        Me.FieldMappingPage.FinishEnabled = False
        Me.FieldMappingPage.HelpText = "A layer to split and a field with values to estimate density are mapped."
        Me.FieldMappingPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldMappingPage.Name = "SplitType"
        Me.FieldMappingPage.NextEnabled = False
        Me.FieldMappingPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldMappingPage.TabIndex = 24
        Me.FieldMappingPage.TabStop = False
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
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Paired field of the layer with the polyline to split"
        '
        'FieldGrid
        '
        Me.FieldGrid.AllowUserToAddRows = False
        Me.FieldGrid.AllowUserToDeleteRows = False
        Me.FieldGrid.AllowUserToResizeRows = False
        Me.FieldGrid.ColumnHeadersHeight = 20
        Me.FieldGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.FieldGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FieldColumn, Me.ValueColumn, Me.HiddenValueColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.FieldGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.FieldGrid.Location = New System.Drawing.Point(6, 42)
        Me.FieldGrid.MultiSelect = False
        Me.FieldGrid.Name = "FieldGrid"
        Me.FieldGrid.RowHeadersVisible = False
        Me.FieldGrid.RowTemplate.Height = 18
        Me.FieldGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldGrid.Size = New System.Drawing.Size(273, 140)
        Me.FieldGrid.TabIndex = 21
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Field"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NameColumn.Width = 80
        '
        'TargetColumn
        '
        Me.TargetColumn.HeaderText = "Paired layer"
        Me.TargetColumn.Name = "TargetColumn"
        Me.TargetColumn.ReadOnly = True
        Me.TargetColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TargetColumn.Width = 150
        '
        'HiddenTargetColumn
        '
        Me.HiddenTargetColumn.HeaderText = "Paired field"
        Me.HiddenTargetColumn.Name = "HiddenTargetColumn"
        Me.HiddenTargetColumn.ReadOnly = True
        Me.HiddenTargetColumn.Visible = False
        Me.HiddenTargetColumn.Width = 80
        '
        'ChoiceListBox
        '
        Me.ChoiceListBox.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChoiceListBox.FormattingEnabled = True
        Me.ChoiceListBox.ItemHeight = 12
        Me.ChoiceListBox.Location = New System.Drawing.Point(110, 268)
        Me.ChoiceListBox.Name = "ChoiceListBox"
        Me.ChoiceListBox.Size = New System.Drawing.Size(43, 16)
        Me.ChoiceListBox.TabIndex = 22
        Me.ChoiceListBox.Visible = False
        '
        'OtherFieldsListBox
        '
        Me.OtherFieldsListBox.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OtherFieldsListBox.FormattingEnabled = True
        Me.OtherFieldsListBox.ItemHeight = 12
        Me.OtherFieldsListBox.Location = New System.Drawing.Point(110, 291)
        Me.OtherFieldsListBox.Name = "OtherFieldsListBox"
        Me.OtherFieldsListBox.Size = New System.Drawing.Size(43, 16)
        Me.OtherFieldsListBox.TabIndex = 23
        Me.OtherFieldsListBox.Visible = False
        '
        'FieldColumn
        '
        Me.FieldColumn.HeaderText = "Field"
        Me.FieldColumn.Name = "FieldColumn"
        Me.FieldColumn.ReadOnly = True
        Me.FieldColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FieldColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FieldColumn.Width = 80
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = "Paired layer"
        Me.ValueColumn.Name = "ValueColumn"
        Me.ValueColumn.ReadOnly = True
        Me.ValueColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ValueColumn.Width = 170
        '
        'HiddenValueColumn
        '
        Me.HiddenValueColumn.HeaderText = "Paired field"
        Me.HiddenValueColumn.Name = "HiddenValueColumn"
        Me.HiddenValueColumn.ReadOnly = True
        Me.HiddenValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.HiddenValueColumn.Visible = False
        Me.HiddenValueColumn.Width = 80
        '
        'SplitPolylineBasicWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.ChoiceListBox)
        Me.Controls.Add(Me.OtherFieldsListBox)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SplitPolylineBasicWizard"
        Me.Text = "Split polylines by other polyline layer"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.FieldMappingPage.ResumeLayout(False)
        CType(Me.FieldGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HiddenTargetColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents FieldMappingPage As NorlaTro.WizardPage
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FieldGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ChoiceListBox As System.Windows.Forms.ListBox
    Friend WithEvents OtherFieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents LengthOption As System.Windows.Forms.RadioButton
    Friend WithEvents SegmentsOption As System.Windows.Forms.RadioButton
    Friend WithEvents VerticesOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllOption As System.Windows.Forms.RadioButton
    Friend WithEvents LengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SegmentsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VerticesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents VEOption As System.Windows.Forms.RadioButton
    Friend WithEvents EqualOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents FieldColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HiddenValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
