Option Strict Off
Option Explicit On

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class RandomPointsInPolygonsWizard
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents MainWizard As NorlaTro.Wizard
	Friend WithEvents FirstPage As NorlaTro.WizardPage
	Friend WithEvents SecondPage As NorlaTro.WizardPage
	Public WithEvents cmdResultShape As System.Windows.Forms.Button
	Public WithEvents txtResult As System.Windows.Forms.TextBox
	Public WithEvents cmbLay As System.Windows.Forms.ComboBox
	Public WithEvents labS1 As System.Windows.Forms.Label
	Public WithEvents labS0 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RandomPointsInPolygonsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.MinDistBetweenGroup = New System.Windows.Forms.GroupBox
        Me.BetweenUnitsLabel = New System.Windows.Forms.Label
        Me.MinDistBetweenTextBox = New System.Windows.Forms.TextBox
        Me.MinDistGroup = New System.Windows.Forms.GroupBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.MinDistTextBox = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.MaxGroup = New System.Windows.Forms.GroupBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.MaxTextBox = New System.Windows.Forms.TextBox
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.FieldComboBox = New System.Windows.Forms.ComboBox
        Me.NumFieldCheckBox = New System.Windows.Forms.CheckBox
        Me.PointCountTextBox = New System.Windows.Forms.TextBox
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.MinDistBetweenGroup.SuspendLayout()
        Me.MinDistGroup.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.MaxGroup.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = ""
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.MinDistBetweenGroup)
        Me.FirstPage.Controls.Add(Me.MinDistGroup)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = True
        Me.FirstPage.HelpText = "Select parameters"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'MinDistBetweenGroup
        '
        Me.MinDistBetweenGroup.Controls.Add(Me.BetweenUnitsLabel)
        Me.MinDistBetweenGroup.Controls.Add(Me.MinDistBetweenTextBox)
        Me.MinDistBetweenGroup.Location = New System.Drawing.Point(18, 101)
        Me.MinDistBetweenGroup.Name = "GroupBox1"
        Me.MinDistBetweenGroup.Size = New System.Drawing.Size(248, 44)
        Me.MinDistBetweenGroup.TabIndex = 21
        Me.MinDistBetweenGroup.TabStop = False
        Me.MinDistBetweenGroup.Text = "Minimum distance between points"
        Me.MinDistBetweenGroup.Visible = False
        '
        'BetweenUnitsLabel
        '
        Me.BetweenUnitsLabel.AutoSize = True
        Me.BetweenUnitsLabel.Location = New System.Drawing.Point(140, 20)
        Me.BetweenUnitsLabel.Name = "Label4"
        Me.BetweenUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.BetweenUnitsLabel.TabIndex = 7
        Me.BetweenUnitsLabel.Text = "Meter"
        '
        'MinDistBetweenTextBox
        '
        Me.MinDistBetweenTextBox.Location = New System.Drawing.Point(25, 17)
        Me.MinDistBetweenTextBox.Name = "txtMinDistBetween"
        Me.MinDistBetweenTextBox.Size = New System.Drawing.Size(78, 20)
        Me.MinDistBetweenTextBox.TabIndex = 0
        Me.MinDistBetweenTextBox.Text = "0"
        Me.MinDistBetweenTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MinDistGroup
        '
        Me.MinDistGroup.Controls.Add(Me.UnitsLabel)
        Me.MinDistGroup.Controls.Add(Me.MinDistTextBox)
        Me.MinDistGroup.Location = New System.Drawing.Point(15, 148)
        Me.MinDistGroup.Name = "fraMinDistBetween"
        Me.MinDistGroup.Size = New System.Drawing.Size(251, 46)
        Me.MinDistGroup.TabIndex = 20
        Me.MinDistGroup.TabStop = False
        Me.MinDistGroup.Text = "Minimum distance from polygon borders"
        Me.MinDistGroup.Visible = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(139, 23)
        Me.UnitsLabel.Name = "lblUnits1"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 7
        Me.UnitsLabel.Text = "Meter"
        '
        'MinDistTextBox
        '
        Me.MinDistTextBox.Location = New System.Drawing.Point(27, 20)
        Me.MinDistTextBox.Name = "txtMinDist"
        Me.MinDistTextBox.Size = New System.Drawing.Size(78, 20)
        Me.MinDistTextBox.TabIndex = 0
        Me.MinDistTextBox.Text = "0"
        Me.MinDistTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(243, 74)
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
        Me.txtResult.Location = New System.Drawing.Point(14, 75)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(14, 27)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(12, 56)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Specify features for layer:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 11)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select input layer in current map:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.MaxGroup)
        Me.SecondPage.Controls.Add(Me.OptionsGroup)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = "Select parameters"
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'MaxGroup
        '
        Me.MaxGroup.Controls.Add(Me.DescriptionLabel)
        Me.MaxGroup.Controls.Add(Me.MaxTextBox)
        Me.MaxGroup.Location = New System.Drawing.Point(6, 78)
        Me.MaxGroup.Name = "fraOptions"
        Me.MaxGroup.Size = New System.Drawing.Size(273, 116)
        Me.MaxGroup.TabIndex = 30
        Me.MaxGroup.TabStop = False
        Me.MaxGroup.Text = "Number to generate"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(7, 46)
        Me.DescriptionLabel.Name = "Label1"
        Me.DescriptionLabel.Size = New System.Drawing.Size(260, 67)
        Me.DescriptionLabel.TabIndex = 4
        Me.DescriptionLabel.Text = "Otherwise limit density of points. This specifies the maximum number of random poi" & _
            "nt possible in a square 100 meter grid (100x100 meter cell)."
        '
        'MaxTextBox
        '
        Me.MaxTextBox.Location = New System.Drawing.Point(8, 19)
        Me.MaxTextBox.Name = "txtMax"
        Me.MaxTextBox.Size = New System.Drawing.Size(68, 20)
        Me.MaxTextBox.TabIndex = 3
        Me.MaxTextBox.Text = "5"
        Me.MaxTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.FieldComboBox)
        Me.OptionsGroup.Controls.Add(Me.NumFieldCheckBox)
        Me.OptionsGroup.Controls.Add(Me.PointCountTextBox)
        Me.OptionsGroup.Location = New System.Drawing.Point(6, 19)
        Me.OptionsGroup.Name = "labDesc"
        Me.OptionsGroup.Size = New System.Drawing.Size(273, 53)
        Me.OptionsGroup.TabIndex = 29
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Number of Random Points in Polygon"
        '
        'FieldComboBox
        '
        Me.FieldComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldComboBox.FormattingEnabled = True
        Me.FieldComboBox.Location = New System.Drawing.Point(159, 25)
        Me.FieldComboBox.Name = "lstFields"
        Me.FieldComboBox.Size = New System.Drawing.Size(108, 21)
        Me.FieldComboBox.TabIndex = 5
        Me.FieldComboBox.Visible = False
        '
        'NumFieldCheckBox
        '
        Me.NumFieldCheckBox.AutoSize = True
        Me.NumFieldCheckBox.Location = New System.Drawing.Point(82, 27)
        Me.NumFieldCheckBox.Name = "chkNumField"
        Me.NumFieldCheckBox.Size = New System.Drawing.Size(71, 17)
        Me.NumFieldCheckBox.TabIndex = 4
        Me.NumFieldCheckBox.Text = "From field"
        Me.NumFieldCheckBox.UseVisualStyleBackColor = True
        '
        'PointCountTextBox
        '
        Me.PointCountTextBox.Location = New System.Drawing.Point(8, 25)
        Me.PointCountTextBox.Name = "txtNumPoints"
        Me.PointCountTextBox.Size = New System.Drawing.Size(68, 20)
        Me.PointCountTextBox.TabIndex = 3
        Me.PointCountTextBox.Text = "0"
        Me.PointCountTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RandomPointsInPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "RandomPointsInPolygonsWizard"
        Me.Text = ""
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.MinDistBetweenGroup.ResumeLayout(False)
        Me.MinDistBetweenGroup.PerformLayout()
        Me.MinDistGroup.ResumeLayout(False)
        Me.MinDistGroup.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.MaxGroup.ResumeLayout(False)
        Me.MaxGroup.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MaxGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents MaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FieldComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NumFieldCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PointCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MinDistGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MinDistTextBox As System.Windows.Forms.TextBox
	Friend WithEvents UnitsLabel As System.Windows.Forms.Label
	Friend WithEvents MinDistBetweenGroup As System.Windows.Forms.GroupBox
	Friend WithEvents BetweenUnitsLabel As System.Windows.Forms.Label
	Friend WithEvents MinDistBetweenTextBox As System.Windows.Forms.TextBox
#End Region
End Class
End Namespace
