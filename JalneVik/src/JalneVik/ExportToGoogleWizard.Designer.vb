Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportToGoogleWizard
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportToGoogleWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FileSaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.LayerDataset = New System.Data.DataSet()
        Me.LayersTable = New System.Data.DataTable()
        Me.LayerColumn = New System.Data.DataColumn()
        Me.NameColumn = New System.Data.DataColumn()
        Me.TranspColumn = New System.Data.DataColumn()
        Me.ZFromColumn = New System.Data.DataColumn()
        Me.ZValueColumn = New System.Data.DataColumn()
        Me.ZUnitsColumn = New System.Data.DataColumn()
        Me.AltitudeColumn = New System.Data.DataColumn()
        Me.ExtrudeColumn = New System.Data.DataColumn()
        Me.SymbolColumn = New System.Data.DataColumn()
        Me.ScaleColumn = New System.Data.DataColumn()
        Me.LabelColumn = New System.Data.DataColumn()
        Me.OptionsList = New System.Windows.Forms.ListBox()
        Me.SymbolListView = New System.Windows.Forms.ListView()
        Me.SymbolImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MainWizard = New NorlaTro.Wizard()
        Me.FirstPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.PrecisionBox = New System.Windows.Forms.TextBox()
        Me.PrecisionLabel = New System.Windows.Forms.Label()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.VisibleOption = New System.Windows.Forms.RadioButton()
        Me.SelectedOption = New System.Windows.Forms.RadioButton()
        Me.DefaultOption = New System.Windows.Forms.RadioButton()
        Me.AllOption = New System.Windows.Forms.RadioButton()
        Me.NameBox = New System.Windows.Forms.TextBox()
        Me.DescriptionBox = New System.Windows.Forms.TextBox()
        Me.StatusLabel2 = New System.Windows.Forms.Label()
        Me.StatusLabel1 = New System.Windows.Forms.Label()
        Me.StatusLabel0 = New System.Windows.Forms.Label()
        Me.SecondPage = New NorlaTro.WizardPage()
        Me.HelpPanel = New System.Windows.Forms.Panel()
        Me.HelpLabel = New System.Windows.Forms.Label()
        Me.OptionsGrid = New System.Windows.Forms.DataGridView()
        Me.LayerTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TranspTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ZFromTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ZValueTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ZUnitsTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AltitudeTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExtrudeCheckColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.LabelCheckColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SymbolTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ScaleTextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.LayerDataset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayersTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.HelpPanel.SuspendLayout()
        CType(Me.OptionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayerDataset
        '
        Me.LayerDataset.DataSetName = ResourceLoader.ane(234820)
        Me.LayerDataset.Tables.AddRange(New System.Data.DataTable() {Me.LayersTable})
        '
        'LayersTable
        '
        Me.LayersTable.Columns.AddRange(New System.Data.DataColumn() {Me.LayerColumn, Me.NameColumn, Me.TranspColumn, Me.ZFromColumn, Me.ZValueColumn, Me.ZUnitsColumn, Me.AltitudeColumn, Me.ExtrudeColumn, Me.SymbolColumn, Me.ScaleColumn, Me.LabelColumn})
        Me.LayersTable.TableName = ResourceLoader.ane(234845)
        '
        'LayerColumn
        '
        Me.LayerColumn.ColumnName = ResourceLoader.ane(234858)
        '
        'NameColumn
        '
        Me.NameColumn.Caption = ResourceLoader.ane(168918)
        Me.NameColumn.ColumnName = ResourceLoader.ane(234869)
        '
        'TranspColumn
        '
        Me.TranspColumn.Caption = ResourceLoader.ane(234880)
        Me.TranspColumn.ColumnName = ResourceLoader.ane(234880)
        Me.TranspColumn.DataType = GetType(Short)
        Me.TranspColumn.DefaultValue = CType(0, Short)
        '
        'ZFromColumn
        '
        Me.ZFromColumn.Caption = ResourceLoader.ane(234893)
        Me.ZFromColumn.ColumnName = ResourceLoader.ane(234904)
        '
        'ZValueColumn
        '
        Me.ZValueColumn.Caption = ResourceLoader.ane(234915)
        Me.ZValueColumn.ColumnName = ResourceLoader.ane(234915)
        '
        'ZUnitsColumn
        '
        Me.ZUnitsColumn.Caption = ResourceLoader.ane(234928)
        Me.ZUnitsColumn.ColumnName = ResourceLoader.ane(234928)
        '
        'AltitudeColumn
        '
        Me.AltitudeColumn.Caption = ResourceLoader.ane(234941)
        Me.AltitudeColumn.ColumnName = ResourceLoader.ane(234941)
        '
        'ExtrudeColumn
        '
        Me.ExtrudeColumn.Caption = ResourceLoader.ane(234958)
        Me.ExtrudeColumn.ColumnName = ResourceLoader.ane(234958)
        Me.ExtrudeColumn.DataType = GetType(Boolean)
        Me.ExtrudeColumn.DefaultValue = False
        '
        'SymbolColumn
        '
        Me.SymbolColumn.Caption = ResourceLoader.ane(234973)
        Me.SymbolColumn.ColumnName = ResourceLoader.ane(234973)
        '
        'ScaleColumn
        '
        Me.ScaleColumn.Caption = ResourceLoader.ane(234986)
        Me.ScaleColumn.ColumnName = ResourceLoader.ane(234986)
        Me.ScaleColumn.DataType = GetType(Double)
        Me.ScaleColumn.DefaultValue = 0.8R
        '
        'LabelColumn
        '
        Me.LabelColumn.Caption = ResourceLoader.ane(9147)
        Me.LabelColumn.ColumnName = ResourceLoader.ane(9147)
        Me.LabelColumn.DataType = GetType(Boolean)
        Me.LabelColumn.DefaultValue = False
        '
        'OptionsList
        '
        Me.OptionsList.Font = New System.Drawing.Font(ResourceLoader.ane(139952), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionsList.FormattingEnabled = True
        Me.OptionsList.ItemHeight = 12
        Me.OptionsList.Location = New System.Drawing.Point(486, 180)
        Me.OptionsList.Name = ResourceLoader.ane(211022)
        Me.OptionsList.Size = New System.Drawing.Size(49, 16)
        Me.OptionsList.TabIndex = 21
        Me.OptionsList.Visible = False
        '
        'SymbolListView
        '
        Me.SymbolListView.FullRowSelect = True
        Me.SymbolListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.SymbolListView.Location = New System.Drawing.Point(474, 214)
        Me.SymbolListView.MultiSelect = False
        Me.SymbolListView.Name = ResourceLoader.ane(234999)
        Me.SymbolListView.Size = New System.Drawing.Size(80, 80)
        Me.SymbolListView.SmallImageList = Me.SymbolImageList
        Me.SymbolListView.TabIndex = 22
        Me.SymbolListView.UseCompatibleStateImageBehavior = False
        Me.SymbolListView.View = System.Windows.Forms.View.Details
        Me.SymbolListView.Visible = False
        '
        'SymbolImageList
        '
        Me.SymbolImageList.ImageStream = CType(resources.GetObject(ResourceLoader.ane(235020)), System.Windows.Forms.ImageListStreamer)
        Me.SymbolImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.SymbolImageList.Images.SetKeyName(0, ResourceLoader.ane(235075))
        Me.SymbolImageList.Images.SetKeyName(1, ResourceLoader.ane(235116))
        Me.SymbolImageList.Images.SetKeyName(2, ResourceLoader.ane(235157))
        Me.SymbolImageList.Images.SetKeyName(3, ResourceLoader.ane(235190))
        Me.SymbolImageList.Images.SetKeyName(4, ResourceLoader.ane(235209))
        Me.SymbolImageList.Images.SetKeyName(5, ResourceLoader.ane(235230))
        Me.SymbolImageList.Images.SetKeyName(6, ResourceLoader.ane(235253))
        Me.SymbolImageList.Images.SetKeyName(7, ResourceLoader.ane(235278))
        Me.SymbolImageList.Images.SetKeyName(8, ResourceLoader.ane(235295))
        Me.SymbolImageList.Images.SetKeyName(9, ResourceLoader.ane(235322))
        Me.SymbolImageList.Images.SetKeyName(10, ResourceLoader.ane(235343))
        Me.SymbolImageList.Images.SetKeyName(11, ResourceLoader.ane(235372))
        '
        'MainWizard
        '
        Me.MainWizard.AutoSize = True
        Me.MainWizard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = ResourceLoader.ane(235403)
        Me.MainWizard.Location = New System.Drawing.Point(5, 0)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(680, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = ResourceLoader.ane(202133)
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(463, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.PrecisionBox)
        Me.FirstPage.Controls.Add(Me.PrecisionLabel)
        Me.FirstPage.Controls.Add(Me.OptionsGroup)
        Me.FirstPage.Controls.Add(Me.NameBox)
        Me.FirstPage.Controls.Add(Me.DescriptionBox)
        Me.FirstPage.Controls.Add(Me.StatusLabel2)
        Me.FirstPage.Controls.Add(Me.StatusLabel1)
        Me.FirstPage.Controls.Add(Me.StatusLabel0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = ResourceLoader.ane(235436)
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = ResourceLoader.ane(202320)
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.PageScaled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(ResourceLoader.ane(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(241, 107)
        Me.cmdResultShape.Name = ResourceLoader.ane(137228)
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 108)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = ResourceLoader.ane(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        '
        'PrecisionBox
        '
        Me.PrecisionBox.Location = New System.Drawing.Point(253, 174)
        Me.PrecisionBox.Name = ResourceLoader.ane(235592)
        Me.PrecisionBox.Size = New System.Drawing.Size(22, 20)
        Me.PrecisionBox.TabIndex = 41
        Me.PrecisionBox.Text = ResourceLoader.ane(132647)
        '
        'PrecisionLabel
        '
        Me.PrecisionLabel.AutoSize = True
        Me.PrecisionLabel.Location = New System.Drawing.Point(12, 178)
        Me.PrecisionLabel.Name = ResourceLoader.ane(235607)
        Me.PrecisionLabel.Size = New System.Drawing.Size(235, 13)
        Me.PrecisionLabel.TabIndex = 40
        Me.PrecisionLabel.Text = ResourceLoader.ane(235622)
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.VisibleOption)
        Me.OptionsGroup.Controls.Add(Me.SelectedOption)
        Me.OptionsGroup.Controls.Add(Me.DefaultOption)
        Me.OptionsGroup.Controls.Add(Me.AllOption)
        Me.OptionsGroup.Location = New System.Drawing.Point(6, 130)
        Me.OptionsGroup.Name = ResourceLoader.ane(235723)
        Me.OptionsGroup.Size = New System.Drawing.Size(273, 38)
        Me.OptionsGroup.TabIndex = 39
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = ResourceLoader.ane(235744)
        '
        'VisibleOption
        '
        Me.VisibleOption.AutoSize = True
        Me.VisibleOption.Location = New System.Drawing.Point(205, 17)
        Me.VisibleOption.Name = ResourceLoader.ane(235807)
        Me.VisibleOption.Size = New System.Drawing.Size(55, 17)
        Me.VisibleOption.TabIndex = 4
        Me.VisibleOption.Text = ResourceLoader.ane(235818)
        Me.VisibleOption.UseVisualStyleBackColor = True
        '
        'SelectedOption
        '
        Me.SelectedOption.AutoSize = True
        Me.SelectedOption.Location = New System.Drawing.Point(129, 17)
        Me.SelectedOption.Name = ResourceLoader.ane(235833)
        Me.SelectedOption.Size = New System.Drawing.Size(69, 17)
        Me.SelectedOption.TabIndex = 3
        Me.SelectedOption.Text = ResourceLoader.ane(235844)
        Me.SelectedOption.UseVisualStyleBackColor = True
        '
        'DefaultOption
        '
        Me.DefaultOption.AutoSize = True
        Me.DefaultOption.Font = New System.Drawing.Font(ResourceLoader.ane(139952), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DefaultOption.Location = New System.Drawing.Point(54, 17)
        Me.DefaultOption.Name = ResourceLoader.ane(235863)
        Me.DefaultOption.Size = New System.Drawing.Size(69, 17)
        Me.DefaultOption.TabIndex = 2
        Me.DefaultOption.Text = ResourceLoader.ane(235874)
        Me.DefaultOption.UseVisualStyleBackColor = True
        '
        'AllOption
        '
        Me.AllOption.AutoSize = True
        Me.AllOption.Checked = True
        Me.AllOption.Font = New System.Drawing.Font(ResourceLoader.ane(139952), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllOption.Location = New System.Drawing.Point(12, 17)
        Me.AllOption.Name = ResourceLoader.ane(235895)
        Me.AllOption.Size = New System.Drawing.Size(36, 17)
        Me.AllOption.TabIndex = 0
        Me.AllOption.TabStop = True
        Me.AllOption.Text = ResourceLoader.ane(111004)
        Me.AllOption.UseVisualStyleBackColor = True
        '
        'NameBox
        '
        Me.NameBox.Location = New System.Drawing.Point(15, 28)
        Me.NameBox.Name = ResourceLoader.ane(235906)
        Me.NameBox.Size = New System.Drawing.Size(251, 20)
        Me.NameBox.TabIndex = 31
        '
        'DescriptionBox
        '
        Me.DescriptionBox.Location = New System.Drawing.Point(15, 68)
        Me.DescriptionBox.Name = ResourceLoader.ane(235921)
        Me.DescriptionBox.Size = New System.Drawing.Size(251, 20)
        Me.DescriptionBox.TabIndex = 28
        '
        'StatusLabel2
        '
        Me.StatusLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel2.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel2.Location = New System.Drawing.Point(12, 92)
        Me.StatusLabel2.Name = ResourceLoader.ane(202910)
        Me.StatusLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel2.Size = New System.Drawing.Size(254, 17)
        Me.StatusLabel2.TabIndex = 20
        Me.StatusLabel2.Text = ResourceLoader.ane(235950)
        '
        'StatusLabel1
        '
        Me.StatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel1.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel1.Location = New System.Drawing.Point(12, 52)
        Me.StatusLabel1.Name = ResourceLoader.ane(202639)
        Me.StatusLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel1.Size = New System.Drawing.Size(254, 17)
        Me.StatusLabel1.TabIndex = 16
        Me.StatusLabel1.Text = ResourceLoader.ane(236017)
        '
        'StatusLabel0
        '
        Me.StatusLabel0.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel0.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel0.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel0.Location = New System.Drawing.Point(12, 12)
        Me.StatusLabel0.Name = ResourceLoader.ane(202712)
        Me.StatusLabel0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel0.Size = New System.Drawing.Size(254, 17)
        Me.StatusLabel0.TabIndex = 15
        Me.StatusLabel0.Text = ResourceLoader.ane(236066)
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.HelpPanel)
        Me.SecondPage.Controls.Add(Me.OptionsGrid)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = ResourceLoader.ane(210676)
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = ResourceLoader.ane(202774)
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.PageScaled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'HelpPanel
        '
        Me.HelpPanel.BackColor = System.Drawing.SystemColors.Info
        Me.HelpPanel.Controls.Add(Me.HelpLabel)
        Me.HelpPanel.Location = New System.Drawing.Point(5, 134)
        Me.HelpPanel.Name = ResourceLoader.ane(135911)
        Me.HelpPanel.Size = New System.Drawing.Size(660, 60)
        Me.HelpPanel.TabIndex = 1
        '
        'HelpLabel
        '
        Me.HelpLabel.Location = New System.Drawing.Point(5, 5)
        Me.HelpLabel.Name = ResourceLoader.ane(236123)
        Me.HelpLabel.Size = New System.Drawing.Size(650, 50)
        Me.HelpLabel.TabIndex = 0
        '
        'OptionsGrid
        '
        Me.OptionsGrid.AllowUserToAddRows = False
        Me.OptionsGrid.AllowUserToDeleteRows = False
        Me.OptionsGrid.AutoGenerateColumns = False
        Me.OptionsGrid.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font(ResourceLoader.ane(139952), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OptionsGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.OptionsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.OptionsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LayerTextColumn, Me.NameTextColumn, Me.TranspTextColumn, Me.ZFromTextColumn, Me.ZValueTextColumn, Me.ZUnitsTextColumn, Me.AltitudeTextColumn, Me.ExtrudeCheckColumn, Me.LabelCheckColumn, Me.SymbolTextColumn, Me.ScaleTextColumn})
        Me.OptionsGrid.DataMember = ResourceLoader.ane(234845)
        Me.OptionsGrid.DataSource = Me.LayerDataset
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(ResourceLoader.ane(139952), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OptionsGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.OptionsGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.OptionsGrid.Location = New System.Drawing.Point(5, 8)
        Me.OptionsGrid.Margin = New System.Windows.Forms.Padding(0)
        Me.OptionsGrid.MaximumSize = New System.Drawing.Size(660, 122)
        Me.OptionsGrid.MinimumSize = New System.Drawing.Size(660, 122)
        Me.OptionsGrid.Name = ResourceLoader.ane(210800)
        Me.OptionsGrid.RowHeadersVisible = False
        Me.OptionsGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OptionsGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.OptionsGrid.ShowRowErrors = False
        Me.OptionsGrid.Size = New System.Drawing.Size(660, 122)
        Me.OptionsGrid.TabIndex = 0
        Me.OptionsGrid.Visible = False
        '
        'LayerTextColumn
        '
        Me.LayerTextColumn.DataPropertyName = ResourceLoader.ane(234858)
        Me.LayerTextColumn.FillWeight = 110.7533!
        Me.LayerTextColumn.HeaderText = ResourceLoader.ane(234858)
        Me.LayerTextColumn.Name = ResourceLoader.ane(236138)
        Me.LayerTextColumn.ReadOnly = True
        Me.LayerTextColumn.Width = 58
        '
        'NameTextColumn
        '
        Me.NameTextColumn.DataPropertyName = ResourceLoader.ane(234869)
        Me.NameTextColumn.FillWeight = 110.7533!
        Me.NameTextColumn.HeaderText = ResourceLoader.ane(168918)
        Me.NameTextColumn.Name = ResourceLoader.ane(236199)
        Me.NameTextColumn.ReadOnly = True
        Me.NameTextColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NameTextColumn.Width = 60
        '
        'TranspTextColumn
        '
        Me.TranspTextColumn.DataPropertyName = ResourceLoader.ane(234880)
        Me.TranspTextColumn.FillWeight = 110.7533!
        Me.TranspTextColumn.HeaderText = ResourceLoader.ane(234880)
        Me.TranspTextColumn.Name = ResourceLoader.ane(236260)
        Me.TranspTextColumn.Width = 65
        '
        'ZFromTextColumn
        '
        Me.ZFromTextColumn.DataPropertyName = ResourceLoader.ane(234904)
        Me.ZFromTextColumn.FillWeight = 110.7533!
        Me.ZFromTextColumn.HeaderText = ResourceLoader.ane(234904)
        Me.ZFromTextColumn.Name = ResourceLoader.ane(236323)
        Me.ZFromTextColumn.ReadOnly = True
        Me.ZFromTextColumn.Width = 62
        '
        'ZValueTextColumn
        '
        Me.ZValueTextColumn.DataPropertyName = ResourceLoader.ane(234915)
        Me.ZValueTextColumn.FillWeight = 110.7533!
        Me.ZValueTextColumn.HeaderText = ResourceLoader.ane(234915)
        Me.ZValueTextColumn.Name = ResourceLoader.ane(236384)
        Me.ZValueTextColumn.Width = 66
        '
        'ZUnitsTextColumn
        '
        Me.ZUnitsTextColumn.DataPropertyName = ResourceLoader.ane(234928)
        Me.ZUnitsTextColumn.FillWeight = 110.7533!
        Me.ZUnitsTextColumn.HeaderText = ResourceLoader.ane(234928)
        Me.ZUnitsTextColumn.Name = ResourceLoader.ane(236447)
        Me.ZUnitsTextColumn.ReadOnly = True
        Me.ZUnitsTextColumn.Width = 63
        '
        'AltitudeTextColumn
        '
        Me.AltitudeTextColumn.DataPropertyName = ResourceLoader.ane(234941)
        Me.AltitudeTextColumn.FillWeight = 110.7533!
        Me.AltitudeTextColumn.HeaderText = ResourceLoader.ane(234941)
        Me.AltitudeTextColumn.Name = ResourceLoader.ane(236510)
        Me.AltitudeTextColumn.ReadOnly = True
        Me.AltitudeTextColumn.Width = 67
        '
        'ExtrudeCheckColumn
        '
        Me.ExtrudeCheckColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ExtrudeCheckColumn.DataPropertyName = ResourceLoader.ane(234958)
        Me.ExtrudeCheckColumn.HeaderText = ResourceLoader.ane(234958)
        Me.ExtrudeCheckColumn.MinimumWidth = 25
        Me.ExtrudeCheckColumn.Name = ResourceLoader.ane(236577)
        Me.ExtrudeCheckColumn.ReadOnly = True
        Me.ExtrudeCheckColumn.Width = 49
        '
        'LabelCheckColumn
        '
        Me.LabelCheckColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.LabelCheckColumn.DataPropertyName = ResourceLoader.ane(9147)
        Me.LabelCheckColumn.HeaderText = ResourceLoader.ane(9147)
        Me.LabelCheckColumn.MinimumWidth = 25
        Me.LabelCheckColumn.Name = ResourceLoader.ane(236644)
        Me.LabelCheckColumn.ReadOnly = True
        Me.LabelCheckColumn.Width = 39
        '
        'SymbolTextColumn
        '
        Me.SymbolTextColumn.DataPropertyName = ResourceLoader.ane(234973)
        Me.SymbolTextColumn.FillWeight = 110.7533!
        Me.SymbolTextColumn.HeaderText = ResourceLoader.ane(234973)
        Me.SymbolTextColumn.Name = ResourceLoader.ane(236707)
        Me.SymbolTextColumn.ReadOnly = True
        Me.SymbolTextColumn.Width = 66
        '
        'ScaleTextColumn
        '
        Me.ScaleTextColumn.DataPropertyName = ResourceLoader.ane(234986)
        Me.ScaleTextColumn.FillWeight = 110.7533!
        Me.ScaleTextColumn.HeaderText = ResourceLoader.ane(54878)
        Me.ScaleTextColumn.Name = ResourceLoader.ane(236770)
        Me.ScaleTextColumn.Width = 59
        '
        'ExportToGoogleWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(684, 308)
        Me.Controls.Add(Me.SymbolListView)
        Me.Controls.Add(Me.OptionsList)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(700, 347)
        Me.MinimumSize = New System.Drawing.Size(700, 347)
        Me.Name = ResourceLoader.ane(236833)
        Me.ShowInTaskbar = False
        Me.Text = ResourceLoader.ane(236874)
        CType(Me.LayerDataset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayersTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.HelpPanel.ResumeLayout(False)
        CType(Me.OptionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents StatusLabel1 As System.Windows.Forms.Label
    Public WithEvents StatusLabel0 As System.Windows.Forms.Label
    Public WithEvents StatusLabel2 As System.Windows.Forms.Label
    Friend WithEvents DescriptionBox As System.Windows.Forms.TextBox
    Friend WithEvents NameBox As System.Windows.Forms.TextBox
    Friend WithEvents FileSaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents VisibleOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedOption As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllOption As System.Windows.Forms.RadioButton
    Friend WithEvents PrecisionBox As System.Windows.Forms.TextBox
    Friend WithEvents PrecisionLabel As System.Windows.Forms.Label
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Friend WithEvents LayerDataset As System.Data.DataSet
    Friend WithEvents LayersTable As System.Data.DataTable
    Friend WithEvents LayerColumn As System.Data.DataColumn
    Friend WithEvents NameColumn As System.Data.DataColumn
    Friend WithEvents TranspColumn As System.Data.DataColumn
    Friend WithEvents ZFromColumn As System.Data.DataColumn
    Friend WithEvents ZValueColumn As System.Data.DataColumn
    Friend WithEvents ZUnitsColumn As System.Data.DataColumn
    Friend WithEvents AltitudeColumn As System.Data.DataColumn
    Friend WithEvents OptionsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OptionsList As System.Windows.Forms.ListBox
    Friend WithEvents ExtrudeColumn As System.Data.DataColumn
    Friend WithEvents SymbolColumn As System.Data.DataColumn
    Friend WithEvents ScaleColumn As System.Data.DataColumn
    Friend WithEvents LabelColumn As System.Data.DataColumn
    Friend WithEvents SymbolListView As System.Windows.Forms.ListView
    Friend WithEvents SymbolImageList As System.Windows.Forms.ImageList
    Friend WithEvents HelpPanel As System.Windows.Forms.Panel
    Friend WithEvents HelpLabel As System.Windows.Forms.Label
    Friend WithEvents LayerTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NameTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TranspTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZFromTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZValueTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZUnitsTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AltitudeTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExtrudeCheckColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LabelCheckColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SymbolTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ScaleTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
