Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class WizardForm2
#Region "Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents PageOne As NorlaTro.WizardPage
    Friend WithEvents PageTwo As NorlaTro.WizardPage
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayoutComboBox As System.Windows.Forms.ComboBox
    Public WithEvents StepOneLabel As System.Windows.Forms.Label
    Public WithEvents StepZeroLabel As System.Windows.Forms.Label
    Public WithEvents FirstButton As System.Windows.Forms.Button
    Public WithEvents SecondButton As System.Windows.Forms.Button
    Public WithEvents SecondListBox As System.Windows.Forms.ListBox
    Public WithEvents FirstListBox As System.Windows.Forms.ListBox
    Public WithEvents OptionsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsListBox As System.Windows.Forms.ListBox
    Friend WithEvents ColumnOne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTwo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnThree As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldsListBox As System.Windows.Forms.ListBox
    Public WithEvents HeaderLabel As System.Windows.Forms.Label
    Public WithEvents ButtonFour As System.Windows.Forms.Button
    Public WithEvents ButtonThree As System.Windows.Forms.Button
    Friend WithEvents PageThree As NorlaTro.WizardPage
    Public WithEvents FooterLabel As System.Windows.Forms.Label
    Friend WithEvents FlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents FlexColumnOne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FlexColumnTwo As System.Windows.Forms.DataGridViewTextBoxColumn

    Private Sub InitializeComponent()
        Me.WizardControl = New NorlaTro.Wizard()
        Me.PageOne = New NorlaTro.WizardPage()
        Me.PageTwo = New NorlaTro.WizardPage()
        Me.ResultShapeButton = New System.Windows.Forms.Button()
        Me.ResultTextBox = New System.Windows.Forms.TextBox()
        Me.LayoutComboBox = New System.Windows.Forms.ComboBox()
        Me.StepOneLabel = New System.Windows.Forms.Label()
        Me.StepZeroLabel = New System.Windows.Forms.Label()
        Me.FirstButton = New System.Windows.Forms.Button()
        Me.SecondButton = New System.Windows.Forms.Button()
        Me.SecondListBox = New System.Windows.Forms.ListBox()
        Me.FirstListBox = New System.Windows.Forms.ListBox()
        Me.OptionsHeaderLabel = New System.Windows.Forms.Label()
        Me.OptionsListBox = New System.Windows.Forms.ListBox()
        Me.ColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnThree = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldsListBox = New System.Windows.Forms.ListBox()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.ButtonFour = New System.Windows.Forms.Button()
        Me.ButtonThree = New System.Windows.Forms.Button()
        Me.PageThree = New NorlaTro.WizardPage()
        Me.FooterLabel = New System.Windows.Forms.Label()
        Me.FlexGrid = New System.Windows.Forms.DataGridView()
        Me.FlexColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FlexColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WizardControl.SuspendLayout()
        Me.PageOne.SuspendLayout()
        Me.PageTwo.SuspendLayout()
        Me.PageThree.SuspendLayout()
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.PageOne)
        Me.WizardControl.Controls.Add(Me.PageTwo)
        Me.WizardControl.Controls.Add(Me.PageThree)
        Me.WizardControl.Location = New System.Drawing.Point(8, 8)
        Me.WizardControl.Name = "WizardControl"
        Me.WizardControl.Pages.AddRange(New NorlaTro.WizardPage() {Me.PageOne, Me.PageTwo, Me.PageThree})
        Me.WizardControl.Size = New System.Drawing.Size(456, 318)
        Me.WizardControl.TabIndex = 0
        '
        'PageOne
        '
        Me.PageOne.Controls.Add(Me.ResultShapeButton)
        Me.PageOne.Controls.Add(Me.ResultTextBox)
        Me.PageOne.Controls.Add(Me.LayoutComboBox)
        Me.PageOne.Controls.Add(Me.StepOneLabel)
        Me.PageOne.Controls.Add(Me.StepZeroLabel)
        Me.PageOne.Controls.Add(Me.FirstButton)
        Me.PageOne.Controls.Add(Me.SecondButton)
        Me.PageOne.Controls.Add(Me.SecondListBox)
        Me.PageOne.Controls.Add(Me.FirstListBox)
        Me.PageOne.Controls.Add(Me.OptionsHeaderLabel)
        Me.PageOne.HelpText = "Select the field data to extract layer"
        Me.PageOne.Location = New System.Drawing.Point(0, 0)
        Me.PageOne.Name = "PageOne"
        Me.PageOne.Size = New System.Drawing.Size(456, 269)
        Me.PageOne.TabIndex = 0
        Me.PageOne.Text = "Select Fields"
        '
        'PageTwo
        '
        Me.PageTwo.Controls.Add(Me.OptionsListBox)
        Me.PageTwo.Controls.Add(Me.FieldsListBox)
        Me.PageTwo.Controls.Add(Me.HeaderLabel)
        Me.PageTwo.Controls.Add(Me.ButtonFour)
        Me.PageTwo.Controls.Add(Me.ButtonThree)
        Me.PageTwo.HelpText = "Select dissolve and/or Stat fields"
        Me.PageTwo.Location = New System.Drawing.Point(0, 0)
        Me.PageTwo.Name = "PageTwo"
        Me.PageTwo.Size = New System.Drawing.Size(456, 269)
        Me.PageTwo.TabIndex = 1
        Me.PageTwo.Text = "Select Dissolve and/or Stat Fields"
        '
        'ResultShapeButton
        '
        Me.ResultShapeButton.Location = New System.Drawing.Point(358, 104)
        Me.ResultShapeButton.Name = "ResultShapeButton"
        Me.ResultShapeButton.Size = New System.Drawing.Size(93, 24)
        Me.ResultShapeButton.TabIndex = 18
        Me.ResultShapeButton.Text = "Browse"
        '
        'ResultTextBox
        '
        Me.ResultTextBox.Location = New System.Drawing.Point(32, 107)
        Me.ResultTextBox.Name = "ResultTextBox"
        Me.ResultTextBox.Size = New System.Drawing.Size(311, 20)
        Me.ResultTextBox.TabIndex = 17
        '
        'LayoutComboBox
        '
        Me.LayoutComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayoutComboBox.Location = New System.Drawing.Point(56, 22)
        Me.LayoutComboBox.Name = "LayoutComboBox"
        Me.LayoutComboBox.Size = New System.Drawing.Size(381, 21)
        Me.LayoutComboBox.TabIndex = 16
        '
        'StepOneLabel
        '
        Me.StepOneLabel.Location = New System.Drawing.Point(13, 217)
        Me.StepOneLabel.Name = "StepOneLabel"
        Me.StepOneLabel.TabIndex = 15
        Me.StepOneLabel.Text = "Select Fields"
        '
        'StepZeroLabel
        '
        Me.StepZeroLabel.Location = New System.Drawing.Point(13, 26)
        Me.StepZeroLabel.Name = "StepZeroLabel"
        Me.StepZeroLabel.TabIndex = 8
        Me.StepZeroLabel.Text = "Layers"
        '
        'FirstButton
        '
        Me.FirstButton.Enabled = False
        Me.FirstButton.Location = New System.Drawing.Point(361, 145)
        Me.FirstButton.Name = "FirstButton"
        Me.FirstButton.Size = New System.Drawing.Size(80, 24)
        Me.FirstButton.TabIndex = 14
        Me.FirstButton.Text = "Remove"
        '
        'SecondButton
        '
        Me.SecondButton.Enabled = False
        Me.SecondButton.Location = New System.Drawing.Point(361, 177)
        Me.SecondButton.Name = "SecondButton"
        Me.SecondButton.Size = New System.Drawing.Size(80, 24)
        Me.SecondButton.TabIndex = 13
        Me.SecondButton.Text = "Add"
        '
        'SecondListBox
        '
        Me.SecondListBox.BackColor = System.Drawing.SystemColors.Control
        Me.SecondListBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.SecondListBox.ItemHeight = 12
        Me.SecondListBox.Location = New System.Drawing.Point(12, 136)
        Me.SecondListBox.Name = "SecondListBox"
        Me.SecondListBox.ScrollAlwaysVisible = True
        Me.SecondListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.SecondListBox.Size = New System.Drawing.Size(339, 136)
        Me.SecondListBox.TabIndex = 12
        '
        'FirstListBox
        '
        Me.FirstListBox.BackColor = System.Drawing.SystemColors.Control
        Me.FirstListBox.CausesValidation = False
        Me.FirstListBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FirstListBox.ItemHeight = 12
        Me.FirstListBox.Location = New System.Drawing.Point(10, 46)
        Me.FirstListBox.Name = "FirstListBox"
        Me.FirstListBox.ScrollAlwaysVisible = True
        Me.FirstListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.FirstListBox.Size = New System.Drawing.Size(341, 160)
        Me.FirstListBox.TabIndex = 9
        '
        'OptionsHeaderLabel
        '
        Me.OptionsHeaderLabel.BackColor = System.Drawing.SystemColors.Control
        Me.OptionsHeaderLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptionsHeaderLabel.Location = New System.Drawing.Point(14, 8)
        Me.OptionsHeaderLabel.Name = "OptionsHeaderLabel"
        Me.OptionsHeaderLabel.Size = New System.Drawing.Size(42, 13)
        Me.OptionsHeaderLabel.TabIndex = 7
        Me.OptionsHeaderLabel.Text = "Fields"
        '
        'OptionsListBox
        '
        Me.OptionsListBox.BackColor = System.Drawing.SystemColors.Control
        Me.OptionsListBox.ForeColor = System.Drawing.Color.Black
        Me.OptionsListBox.ItemHeight = 12
        Me.OptionsListBox.Location = New System.Drawing.Point(272, 40)
        Me.OptionsListBox.Name = "OptionsListBox"
        Me.OptionsListBox.Size = New System.Drawing.Size(176, 232)
        Me.OptionsListBox.TabIndex = 15
        '
        'ColumnOne
        '
        Me.ColumnOne.HeaderText = "Column1"
        Me.ColumnOne.Name = "ColumnOne"
        Me.ColumnOne.Width = 140
        '
        'ColumnTwo
        '
        Me.ColumnTwo.HeaderText = "Column1"
        Me.ColumnTwo.Name = "ColumnTwo"
        Me.ColumnTwo.Width = 140
        '
        'ColumnThree
        '
        Me.ColumnThree.HeaderText = "Column3"
        Me.ColumnThree.Name = "ColumnThree"
        '
        'FieldsListBox
        '
        Me.FieldsListBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.FieldsListBox.ForeColor = System.Drawing.Color.Black
        Me.FieldsListBox.ItemHeight = 12
        Me.FieldsListBox.Location = New System.Drawing.Point(0, 40)
        Me.FieldsListBox.Name = "FieldsListBox"
        Me.FieldsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.FieldsListBox.Size = New System.Drawing.Size(208, 232)
        Me.FieldsListBox.TabIndex = 14
        '
        'HeaderLabel
        '
        Me.HeaderLabel.BackColor = System.Drawing.SystemColors.Control
        Me.HeaderLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HeaderLabel.Location = New System.Drawing.Point(0, 8)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(80, 29)
        Me.HeaderLabel.TabIndex = 8
        Me.HeaderLabel.Text = "Avalaible Fields"
        '
        'ButtonFour
        '
        Me.ButtonFour.Location = New System.Drawing.Point(216, 160)
        Me.ButtonFour.Name = "ButtonFour"
        Me.ButtonFour.Size = New System.Drawing.Size(48, 23)
        Me.ButtonFour.TabIndex = 11
        Me.ButtonFour.Text = ">"
        '
        'ButtonThree
        '
        Me.ButtonThree.Location = New System.Drawing.Point(216, 88)
        Me.ButtonThree.Name = "ButtonThree"
        Me.ButtonThree.Size = New System.Drawing.Size(48, 23)
        Me.ButtonThree.TabIndex = 10
        Me.ButtonThree.Text = ">"
        '
        'PageThree
        '
        Me.PageThree.Controls.Add(Me.FooterLabel)
        Me.PageThree.Controls.Add(Me.FlexGrid)
        Me.PageThree.Location = New System.Drawing.Point(0, 0)
        Me.PageThree.Name = "PageThree"
        Me.PageThree.Size = New System.Drawing.Size(456, 269)
        Me.PageThree.TabIndex = 2
        '
        'FooterLabel
        '
        Me.FooterLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FooterLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FooterLabel.Location = New System.Drawing.Point(14, 11)
        Me.FooterLabel.Name = "FooterLabel"
        Me.FooterLabel.Size = New System.Drawing.Size(296, 20)
        Me.FooterLabel.TabIndex = 9
        Me.FooterLabel.Text = "Fields List"
        '
        'FlexGrid
        '
        Me.FlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FlexColumnOne, Me.FlexColumnTwo})
        Me.FlexGrid.Location = New System.Drawing.Point(15, 41)
        Me.FlexGrid.Name = "FlexGrid"
        Me.FlexGrid.Size = New System.Drawing.Size(428, 210)
        Me.FlexGrid.TabIndex = 33
        '
        'FlexColumnOne
        '
        Me.FlexColumnOne.HeaderText = "Sort Fields"
        Me.FlexColumnOne.Name = "FlexColumnOne"
        Me.FlexColumnOne.ReadOnly = True
        Me.FlexColumnOne.Width = 185
        '
        'FlexColumnTwo
        '
        Me.FlexColumnTwo.HeaderText = "Order"
        Me.FlexColumnTwo.Name = "FlexColumnTwo"
        Me.FlexColumnTwo.ReadOnly = True
        '
        'WizardForm2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 337)
        Me.Controls.Add(Me.WizardControl)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Name = "WizardForm2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dissolve Wizard [Step 1 of 2]"
        Me.WizardControl.ResumeLayout(False)
        Me.PageOne.ResumeLayout(False)
        Me.PageOne.PerformLayout()
        Me.PageTwo.ResumeLayout(False)
        Me.PageThree.ResumeLayout(False)
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
End Namespace
