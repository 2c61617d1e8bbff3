Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EliminatePolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form outush ds override Dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EliminatePolygonsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.RatioButton = New System.Windows.Forms.Button
        Me.SelectedLabel = New System.Windows.Forms.Label
        Me.RatioCaptionLabel = New System.Windows.Forms.Label
        Me.RatioLabel = New System.Windows.Forms.Label
        Me.RatioTextBox = New System.Windows.Forms.TextBox
        Me.StatsGroup = New System.Windows.Forms.GroupBox
        Me.MeanLabel = New System.Windows.Forms.Label
        Me.MaxLabel = New System.Windows.Forms.Label
        Me.MinLabel = New System.Windows.Forms.Label
        Me.CircularityOption = New System.Windows.Forms.RadioButton
        Me.ThicknessOption = New System.Windows.Forms.RadioButton
        Me.AttributeOption = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.ThirdPage = New NorlaTro.WizardPage
        Me.FieldComboBox = New System.Windows.Forms.ComboBox
        Me.IdentifyOption = New System.Windows.Forms.RadioButton
        Me.FieldOption = New System.Windows.Forms.RadioButton
        Me.LongestOption = New System.Windows.Forms.RadioButton
        Me.LargestOption = New System.Windows.Forms.RadioButton
        Me.DeleteOption = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.StatsGroup.SuspendLayout()
        Me.ThirdPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.Controls.Add(Me.ThirdPage)
        Me.MainWizard.HelpTitle = "Eliminate small Polygons (Polygon + Line + Point)"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Pages.Add(Me.ThirdPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "The GeoWizard is trying to eliminate ( erase ) small polygons. The layer must be " & _
            "editable ( in edit mode )."
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Result File:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select a Polygon Layer:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.RatioButton)
        Me.SecondPage.Controls.Add(Me.SelectedLabel)
        Me.SecondPage.Controls.Add(Me.RatioCaptionLabel)
        Me.SecondPage.Controls.Add(Me.RatioLabel)
        Me.SecondPage.Controls.Add(Me.RatioTextBox)
        Me.SecondPage.Controls.Add(Me.StatsGroup)
        Me.SecondPage.Controls.Add(Me.CircularityOption)
        Me.SecondPage.Controls.Add(Me.ThicknessOption)
        Me.SecondPage.Controls.Add(Me.AttributeOption)
        Me.SecondPage.Controls.Add(Me.Label2)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = "Select the type of ratio to use for geometric elimination."
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'RatioButton
        '
        Me.RatioButton.Location = New System.Drawing.Point(178, 144)
        Me.RatioButton.Name = "cmdRatio"
        Me.RatioButton.Size = New System.Drawing.Size(101, 22)
        Me.RatioButton.TabIndex = 27
        Me.RatioButton.Text = "Verify Threshold"
        Me.RatioButton.UseVisualStyleBackColor = True
        Me.RatioButton.Visible = False
        '
        'SelectedLabel
        '
        Me.SelectedLabel.AutoSize = True
        Me.SelectedLabel.Location = New System.Drawing.Point(149, 176)
        Me.SelectedLabel.Name = "labSelected"
        Me.SelectedLabel.Size = New System.Drawing.Size(13, 13)
        Me.SelectedLabel.TabIndex = 26
        Me.SelectedLabel.Text = "0"
        '
        'RatioCaptionLabel
        '
        Me.RatioCaptionLabel.AutoSize = True
        Me.RatioCaptionLabel.Location = New System.Drawing.Point(10, 176)
        Me.RatioCaptionLabel.Name = "Label7"
        Me.RatioCaptionLabel.Size = New System.Drawing.Size(133, 13)
        Me.RatioCaptionLabel.TabIndex = 25
        Me.RatioCaptionLabel.Text = "Features to eliminate (qty):"
        '
        'RatioLabel
        '
        Me.RatioLabel.AutoSize = True
        Me.RatioLabel.Location = New System.Drawing.Point(10, 148)
        Me.RatioLabel.Name = "labRatio"
        Me.RatioLabel.Size = New System.Drawing.Size(64, 13)
        Me.RatioLabel.TabIndex = 24
        Me.RatioLabel.Text = "Threshold:"
        Me.RatioLabel.Visible = False
        '
        'RatioTextBox
        '
        Me.RatioTextBox.Location = New System.Drawing.Point(76, 145)
        Me.RatioTextBox.Name = "txtRatio"
        Me.RatioTextBox.Size = New System.Drawing.Size(96, 20)
        Me.RatioTextBox.TabIndex = 23
        Me.RatioTextBox.Visible = False
        '
        'StatsGroup
        '
        Me.StatsGroup.Controls.Add(Me.MeanLabel)
        Me.StatsGroup.Controls.Add(Me.MaxLabel)
        Me.StatsGroup.Controls.Add(Me.MinLabel)
        Me.StatsGroup.Location = New System.Drawing.Point(6, 59)
        Me.StatsGroup.Name = "fraStats"
        Me.StatsGroup.Size = New System.Drawing.Size(273, 79)
        Me.StatsGroup.TabIndex = 22
        Me.StatsGroup.TabStop = False
        Me.StatsGroup.Text = "Selected feature properties"
        Me.StatsGroup.Visible = False
        '
        'MeanLabel
        '
        Me.MeanLabel.AutoSize = True
        Me.MeanLabel.Location = New System.Drawing.Point(12, 60)
        Me.MeanLabel.Name = "labMean"
        Me.MeanLabel.Size = New System.Drawing.Size(37, 13)
        Me.MeanLabel.TabIndex = 2
        Me.MeanLabel.Text = "Mean:"
        '
        'MaxLabel
        '
        Me.MaxLabel.AutoSize = True
        Me.MaxLabel.Location = New System.Drawing.Point(12, 38)
        Me.MaxLabel.Name = "labMax"
        Me.MaxLabel.Size = New System.Drawing.Size(30, 13)
        Me.MaxLabel.TabIndex = 1
        Me.MaxLabel.Text = "Max:"
        '
        'MinLabel
        '
        Me.MinLabel.AutoSize = True
        Me.MinLabel.Location = New System.Drawing.Point(12, 16)
        Me.MinLabel.Name = "labMin"
        Me.MinLabel.Size = New System.Drawing.Size(27, 13)
        Me.MinLabel.TabIndex = 0
        Me.MinLabel.Text = "Min:"
        '
        'CircularityOption
        '
        Me.CircularityOption.AutoSize = True
        Me.CircularityOption.Location = New System.Drawing.Point(209, 36)
        Me.CircularityOption.Name = "opIdentify"
        Me.CircularityOption.Size = New System.Drawing.Size(70, 17)
        Me.CircularityOption.TabIndex = 21
        Me.CircularityOption.TabStop = True
        Me.CircularityOption.Text = "Identify"
        Me.CircularityOption.UseVisualStyleBackColor = True
        '
        'ThicknessOption
        '
        Me.ThicknessOption.AutoSize = True
        Me.ThicknessOption.Location = New System.Drawing.Point(102, 36)
        Me.ThicknessOption.Name = "opField"
        Me.ThicknessOption.Size = New System.Drawing.Size(102, 17)
        Me.ThicknessOption.TabIndex = 20
        Me.ThicknessOption.TabStop = True
        Me.ThicknessOption.Text = "Select by Field"
        Me.ThicknessOption.UseVisualStyleBackColor = True
        '
        'AttributeOption
        '
        Me.AttributeOption.AutoSize = True
        Me.AttributeOption.Location = New System.Drawing.Point(6, 36)
        Me.AttributeOption.Name = "opLongest"
        Me.AttributeOption.Size = New System.Drawing.Size(95, 17)
        Me.AttributeOption.TabIndex = 19
        Me.AttributeOption.TabStop = True
        Me.AttributeOption.Text = "Select Longest"
        Me.AttributeOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(17, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Ratio:"
        '
        'ThirdPage
        '
        Me.ThirdPage.BackEnabled = True
        Me.ThirdPage.Controls.Add(Me.FieldComboBox)
        Me.ThirdPage.Controls.Add(Me.IdentifyOption)
        Me.ThirdPage.Controls.Add(Me.FieldOption)
        Me.ThirdPage.Controls.Add(Me.LongestOption)
        Me.ThirdPage.Controls.Add(Me.LargestOption)
        Me.ThirdPage.Controls.Add(Me.DeleteOption)
        Me.ThirdPage.Controls.Add(Me.Label3)
        Me.ThirdPage.FinishEnabled = True
        Me.ThirdPage.HelpText = "The GeoWizard is trying to join small areas to neighbors according to the select" & _
            "ed method. Neighbors are considered those polygons that share a boundary with th" & _
            "e small area."
        Me.ThirdPage.Location = New System.Drawing.Point(0, 50)
        Me.ThirdPage.Name = "WizardPage3"
        Me.ThirdPage.NextEnabled = False
        Me.ThirdPage.Size = New System.Drawing.Size(285, 200)
        Me.ThirdPage.TabIndex = 23
        Me.ThirdPage.TabStop = False
        '
        'FieldComboBox
        '
        Me.FieldComboBox.FormattingEnabled = True
        Me.FieldComboBox.Location = New System.Drawing.Point(18, 138)
        Me.FieldComboBox.Name = "cmbField"
        Me.FieldComboBox.Size = New System.Drawing.Size(208, 21)
        Me.FieldComboBox.TabIndex = 28
        Me.FieldComboBox.Visible = False
        '
        'IdentifyOption
        '
        Me.IdentifyOption.AutoSize = True
        Me.IdentifyOption.Location = New System.Drawing.Point(18, 169)
        Me.IdentifyOption.Name = "opLargest"
        Me.IdentifyOption.Size = New System.Drawing.Size(59, 17)
        Me.IdentifyOption.TabIndex = 27
        Me.IdentifyOption.Text = "Largest"
        Me.IdentifyOption.UseVisualStyleBackColor = True
        '
        'FieldOption
        '
        Me.FieldOption.AutoSize = True
        Me.FieldOption.Location = New System.Drawing.Point(18, 115)
        Me.FieldOption.Name = "opDelete"
        Me.FieldOption.Size = New System.Drawing.Size(199, 17)
        Me.FieldOption.TabIndex = 26
        Me.FieldOption.Text = "Delete selected without merging"
        Me.FieldOption.UseVisualStyleBackColor = True
        '
        'LongestOption
        '
        Me.LongestOption.AutoSize = True
        Me.LongestOption.Location = New System.Drawing.Point(18, 92)
        Me.LongestOption.Name = "opAttribute"
        Me.LongestOption.Size = New System.Drawing.Size(177, 17)
        Me.LongestOption.TabIndex = 25
        Me.LongestOption.Text = "Neighbors with Greater attribute"
        Me.LongestOption.UseVisualStyleBackColor = True
        '
        'LargestOption
        '
        Me.LargestOption.AutoSize = True
        Me.LargestOption.Checked = True
        Me.LargestOption.Location = New System.Drawing.Point(18, 69)
        Me.LargestOption.Name = "opThickness"
        Me.LargestOption.Size = New System.Drawing.Size(107, 17)
        Me.LargestOption.TabIndex = 24
        Me.LargestOption.TabStop = True
        Me.LargestOption.Text = "Maximum Touch"
        Me.LargestOption.UseVisualStyleBackColor = True
        '
        'DeleteOption
        '
        Me.DeleteOption.AutoSize = True
        Me.DeleteOption.Location = New System.Drawing.Point(18, 46)
        Me.DeleteOption.Name = "opCircularity"
        Me.DeleteOption.Size = New System.Drawing.Size(56, 17)
        Me.DeleteOption.TabIndex = 23
        Me.DeleteOption.Text = "Longest"
        Me.DeleteOption.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(217, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Join small areas to neighbors according to:"
        '
        'EliminatePolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "EliminatePolygonsWizard"
        Me.Text = "Eliminate small Polygons (Polygon + Line + Point)"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.StatsGroup.ResumeLayout(False)
        Me.StatsGroup.PerformLayout()
        Me.ThirdPage.ResumeLayout(False)
        Me.ThirdPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Friend WithEvents ThirdPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CircularityOption As System.Windows.Forms.RadioButton
    Friend WithEvents ThicknessOption As System.Windows.Forms.RadioButton
    Friend WithEvents AttributeOption As System.Windows.Forms.RadioButton
    Friend WithEvents StatsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MeanLabel As System.Windows.Forms.Label
    Friend WithEvents MaxLabel As System.Windows.Forms.Label
    Friend WithEvents MinLabel As System.Windows.Forms.Label
    Friend WithEvents RatioButton As System.Windows.Forms.Button
    Friend WithEvents SelectedLabel As System.Windows.Forms.Label
    Friend WithEvents RatioCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents RatioLabel As System.Windows.Forms.Label
    Friend WithEvents RatioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FieldComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents IdentifyOption As System.Windows.Forms.RadioButton
    Friend WithEvents FieldOption As System.Windows.Forms.RadioButton
    Friend WithEvents LongestOption As System.Windows.Forms.RadioButton
    Friend WithEvents LargestOption As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteOption As System.Windows.Forms.RadioButton
End Class
End Namespace
