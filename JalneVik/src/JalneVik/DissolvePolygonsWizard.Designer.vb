Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DissolvePolygonsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DissolvePolygonsWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.cmd1 = New System.Windows.Forms.Button
        Me.cmd0 = New System.Windows.Forms.Button
        Me.lst2 = New System.Windows.Forms.ListBox
        Me.lst1 = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.pFlexGrid = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PairedField = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.lstOptions = New System.Windows.Forms.ListBox
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.HelpTitle = "renroMex Wizard"
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.Wizard1.Pages.Add(Me.WizardPage3)
        Me.Wizard1.Size = New System.Drawing.Size(460, 290)
        Me.Wizard1.StartItemIndex = 0
        Me.Wizard1.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "renroMex Wizard"
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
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
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Change the name the Dissolved Lines in this folder:"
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
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Output ploygon feature class:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.cmd1)
        Me.WizardPage2.Controls.Add(Me.cmd0)
        Me.WizardPage2.Controls.Add(Me.lst2)
        Me.WizardPage2.Controls.Add(Me.lst1)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "renroMex Wizard"
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'cmd1
        '
        Me.cmd1.BackColor = System.Drawing.SystemColors.Control
        Me.cmd1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd1.Enabled = False
        Me.cmd1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd1.Location = New System.Drawing.Point(130, 122)
        Me.cmd1.Name = "cmd1"
        Me.cmd1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd1.Size = New System.Drawing.Size(25, 22)
        Me.cmd1.TabIndex = 26
        Me.cmd1.Text = "<"
        Me.cmd1.UseVisualStyleBackColor = False
        '
        'cmd0
        '
        Me.cmd0.BackColor = System.Drawing.SystemColors.Control
        Me.cmd0.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd0.Enabled = False
        Me.cmd0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd0.Location = New System.Drawing.Point(130, 90)
        Me.cmd0.Name = "cmd0"
        Me.cmd0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd0.Size = New System.Drawing.Size(25, 22)
        Me.cmd0.TabIndex = 25
        Me.cmd0.Text = ">"
        Me.cmd0.UseVisualStyleBackColor = False
        '
        'lst2
        '
        Me.lst2.BackColor = System.Drawing.SystemColors.Window
        Me.lst2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lst2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst2.ItemHeight = 14
        Me.lst2.Location = New System.Drawing.Point(159, 58)
        Me.lst2.Name = "lst2"
        Me.lst2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lst2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lst2.Size = New System.Drawing.Size(113, 116)
        Me.lst2.TabIndex = 24
        '
        'lst1
        '
        Me.lst1.BackColor = System.Drawing.SystemColors.Window
        Me.lst1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lst1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lst1.ItemHeight = 14
        Me.lst1.Location = New System.Drawing.Point(13, 58)
        Me.lst1.Name = "lst1"
        Me.lst1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lst1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lst1.Size = New System.Drawing.Size(113, 116)
        Me.lst1.TabIndex = 23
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
        Me.Label2.Text = "Use fields to dissolve polygons by :"
        '
        'WizardPage3
        '
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.Controls.Add(Me.Label3)
        Me.WizardPage3.Controls.Add(Me.pFlexGrid)
        Me.WizardPage3.FinishEnabled = False
        Me.WizardPage3.HelpText = "Dissolve Wizard"
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 23
        Me.WizardPage3.TabStop = False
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
        Me.Label3.Text = "Choose fields to use for the polygon dissolve."
        '
        'pFlexGrid
        '
        Me.pFlexGrid.AllowUserToAddRows = False
        Me.pFlexGrid.AllowUserToDeleteRows = False
        Me.pFlexGrid.AllowUserToResizeRows = False
        Me.pFlexGrid.ColumnHeadersHeight = 20
        Me.pFlexGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pFlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.PairedField})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.pFlexGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.pFlexGrid.Location = New System.Drawing.Point(6, 42)
        Me.pFlexGrid.MultiSelect = False
        Me.pFlexGrid.Name = "FlexGrid"
        Me.pFlexGrid.RowHeadersVisible = False
        Me.pFlexGrid.RowTemplate.Height = 18
        Me.pFlexGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.Size = New System.Drawing.Size(273, 140)
        Me.pFlexGrid.TabIndex = 19
        '
        'Column1
        '
        Me.Column1.HeaderText = "Pass"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 80
        '
        'Column2
        '
        Me.Column2.HeaderText = "Dissolve Field"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 170
        '
        'PairedField
        '
        Me.PairedField.HeaderText = "Paired Field"
        Me.PairedField.Name = "Column3"
        Me.PairedField.ReadOnly = True
        Me.PairedField.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PairedField.Visible = False
        Me.PairedField.Width = 80
        '
        'lstFields
        '
        Me.lstFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.ItemHeight = 12
        Me.lstFields.Location = New System.Drawing.Point(107, 285)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(43, 16)
        Me.lstFields.TabIndex = 21
        Me.lstFields.Visible = False
        '
        'lstOptions
        '
        Me.lstOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOptions.FormattingEnabled = True
        Me.lstOptions.ItemHeight = 12
        Me.lstOptions.Location = New System.Drawing.Point(107, 262)
        Me.lstOptions.Name = "lstOptions"
        Me.lstOptions.Size = New System.Drawing.Size(43, 16)
        Me.lstOptions.TabIndex = 20
        Me.lstOptions.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Pass"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Dissolve Field"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Paired Field"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 80
        '
        'DissolvePolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.lstOptions)
        Me.Controls.Add(Me.lstFields)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "DissolvePolygonsWizard"
        Me.Text = "Dissolve Shape"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage3.ResumeLayout(False)
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents cmd1 As System.Windows.Forms.Button
    Public WithEvents cmd0 As System.Windows.Forms.Button
    Public WithEvents lst2 As System.Windows.Forms.ListBox
    Public WithEvents lst1 As System.Windows.Forms.ListBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedField As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
