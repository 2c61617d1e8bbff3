Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RandomPointsOnPolylineWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RandomPointsOnPolylineWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.MinDistanceGroup = New System.Windows.Forms.GroupBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.MinDistanceTextBox = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.LayerInfoLabel = New System.Windows.Forms.Label
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.FieldPage = New NorlaTro.WizardPage
        Me.DescriptionGroup = New System.Windows.Forms.GroupBox
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.MaxTextBox = New System.Windows.Forms.TextBox
        Me.FieldOptionsGroup = New System.Windows.Forms.GroupBox
        Me.FieldComboBox = New System.Windows.Forms.ComboBox
        Me.NumericFieldCheckBox = New System.Windows.Forms.CheckBox
        Me.PointCountTextBox = New System.Windows.Forms.TextBox
        Me.WizardControl.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.MinDistanceGroup.SuspendLayout()
        Me.FieldPage.SuspendLayout()
        Me.DescriptionGroup.SuspendLayout()
        Me.FieldOptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.LayerPage)
        Me.WizardControl.Controls.Add(Me.FieldPage)
        Me.WizardControl.HelpTitle = "Random points on Polyline"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.LayerPage)
        Me.WizardControl.Pages.Add(Me.FieldPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.MinDistanceGroup)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.LayerComboBox)
        Me.LayerPage.Controls.Add(Me.LayerInfoLabel)
        Me.LayerPage.Controls.Add(Me.LayerPromptLabel)
        Me.LayerPage.FinishEnabled = True
        Me.LayerPage.HelpText = Global.App.ResourceLoader.GetString(306960)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'MinDistanceGroup
        '
        Me.MinDistanceGroup.Controls.Add(Me.UnitsLabel)
        Me.MinDistanceGroup.Controls.Add(Me.MinDistanceTextBox)
        Me.MinDistanceGroup.Location = New System.Drawing.Point(15, 132)
        Me.MinDistanceGroup.Name = "GroupBox2"
        Me.MinDistanceGroup.Size = New System.Drawing.Size(251, 53)
        Me.MinDistanceGroup.TabIndex = 21
        Me.MinDistanceGroup.TabStop = False
        Me.MinDistanceGroup.Text = "Minimal distance between locations (meters)"
        Me.MinDistanceGroup.Visible = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(135, 22)
        Me.UnitsLabel.Name = "Label3"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 7
        Me.UnitsLabel.Text = "Units"
        '
        'MinDistanceTextBox
        '
        Me.MinDistanceTextBox.Location = New System.Drawing.Point(6, 19)
        Me.MinDistanceTextBox.Name = "txtMinDist"
        Me.MinDistanceTextBox.Size = New System.Drawing.Size(78, 20)
        Me.MinDistanceTextBox.TabIndex = 0
        Me.MinDistanceTextBox.Text = "0"
        Me.MinDistanceTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 91)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 92)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 36)
        Me.LayerComboBox.Name = "cmbLay"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'LayerInfoLabel
        '
        Me.LayerInfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerInfoLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerInfoLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerInfoLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerInfoLabel.Location = New System.Drawing.Point(12, 72)
        Me.LayerInfoLabel.Name = "labS1"
        Me.LayerInfoLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerInfoLabel.Size = New System.Drawing.Size(254, 17)
        Me.LayerInfoLabel.TabIndex = 16
        Me.LayerInfoLabel.Text = "Location of results"
        Me.LayerInfoLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(12, 16)
        Me.LayerPromptLabel.Name = "labS0"
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(209, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = "Input PolyLine Layer"
        '
        'FieldPage
        '
        Me.FieldPage.BackEnabled = True
        Me.FieldPage.Controls.Add(Me.DescriptionGroup)
        Me.FieldPage.Controls.Add(Me.FieldOptionsGroup)
        Me.FieldPage.FinishEnabled = True
        Me.FieldPage.HelpText = Global.App.ResourceLoader.GetString(306960)
        Me.FieldPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldPage.Name = "WizardPage2"
        Me.FieldPage.NextEnabled = False
        Me.FieldPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldPage.TabIndex = 23
        Me.FieldPage.TabStop = False
        '
        'DescriptionGroup
        '
        Me.DescriptionGroup.Controls.Add(Me.DescriptionLabel)
        Me.DescriptionGroup.Controls.Add(Me.MaxTextBox)
        Me.DescriptionGroup.Location = New System.Drawing.Point(6, 78)
        Me.DescriptionGroup.Name = "GroupBox1"
        Me.DescriptionGroup.Size = New System.Drawing.Size(273, 116)
        Me.DescriptionGroup.TabIndex = 30
        Me.DescriptionGroup.TabStop = False
        Me.DescriptionGroup.Text = "Max number of random points per polyline"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(7, 46)
        Me.DescriptionLabel.Name = "labDesc"
        Me.DescriptionLabel.Size = New System.Drawing.Size(260, 67)
        Me.DescriptionLabel.TabIndex = 4
        Me.DescriptionLabel.Text = resources.GetString("labDesc.Text")
        '
        'MaxTextBox
        '
        Me.MaxTextBox.Location = New System.Drawing.Point(8, 19)
        Me.MaxTextBox.Name = "txtMax"
        Me.MaxTextBox.Size = New System.Drawing.Size(68, 20)
        Me.MaxTextBox.TabIndex = 3
        Me.MaxTextBox.Text = "500"
        Me.MaxTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FieldOptionsGroup
        '
        Me.FieldOptionsGroup.Controls.Add(Me.FieldComboBox)
        Me.FieldOptionsGroup.Controls.Add(Me.NumericFieldCheckBox)
        Me.FieldOptionsGroup.Controls.Add(Me.PointCountTextBox)
        Me.FieldOptionsGroup.Location = New System.Drawing.Point(6, 19)
        Me.FieldOptionsGroup.Name = "fraSRef"
        Me.FieldOptionsGroup.Size = New System.Drawing.Size(273, 53)
        Me.FieldOptionsGroup.TabIndex = 29
        Me.FieldOptionsGroup.TabStop = False
        Me.FieldOptionsGroup.Text = "Random points per polyline"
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
        'NumericFieldCheckBox
        '
        Me.NumericFieldCheckBox.AutoSize = True
        Me.NumericFieldCheckBox.Location = New System.Drawing.Point(82, 27)
        Me.NumericFieldCheckBox.Name = "chkNumField"
        Me.NumericFieldCheckBox.Size = New System.Drawing.Size(71, 17)
        Me.NumericFieldCheckBox.TabIndex = 4
        Me.NumericFieldCheckBox.Text = "Use field:"
        Me.NumericFieldCheckBox.UseVisualStyleBackColor = True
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
        'RandomPointsOnPolylineWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "RandomPointsOnPolylineWizard"
        Me.Text = "Random points on Polyline"
        Me.WizardControl.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.MinDistanceGroup.ResumeLayout(False)
        Me.MinDistanceGroup.PerformLayout()
        Me.FieldPage.ResumeLayout(False)
        Me.DescriptionGroup.ResumeLayout(False)
        Me.DescriptionGroup.PerformLayout()
        Me.FieldOptionsGroup.ResumeLayout(False)
        Me.FieldOptionsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents FieldPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents LayerInfoLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Friend WithEvents MinDistanceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents MaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FieldComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NumericFieldCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PointCountTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FieldOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents MinDistanceTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
