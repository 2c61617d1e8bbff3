Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolygonToPolylineAdvancedWizard
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolygonToPolylineAdvancedWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.LayerStatusLabel = New System.Windows.Forms.Label
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.FieldPage = New NorlaTro.WizardPage
        Me.cmbField = New System.Windows.Forms.ComboBox
        Me.FieldLabel = New System.Windows.Forms.Label
        Me.FuzzyUnitsLabel = New System.Windows.Forms.Label
        Me.FuzzyResetButton = New System.Windows.Forms.Button
        Me.FuzzyTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.OverlapPage = New NorlaTro.WizardPage
        Me.cmdOverlapShape = New System.Windows.Forms.Button
        Me.OverlapTextBox = New System.Windows.Forms.TextBox
        Me.labOverlaps = New System.Windows.Forms.Label
        Me.OverlapCheckBox = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.FieldPage.SuspendLayout()
        Me.OverlapPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.FieldPage)
        Me.MainWizard.Controls.Add(Me.OverlapPage)
        Me.MainWizard.HelpTitle = "ET GeoWizards v11.5"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.FieldPage)
        Me.MainWizard.Pages.Add(Me.OverlapPage)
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
        Me.LayerPage.Controls.Add(Me.LayerStatusLabel)
        Me.LayerPage.Controls.Add(Me.LayerPromptLabel)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "Select polygon layer from which to create the polyline layer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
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
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'LayerStatusLabel
        '
        Me.LayerStatusLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerStatusLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerStatusLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerStatusLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerStatusLabel.Location = New System.Drawing.Point(15, 105)
        Me.LayerStatusLabel.Name = "labS1"
        Me.LayerStatusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerStatusLabel.Size = New System.Drawing.Size(254, 17)
        Me.LayerStatusLabel.TabIndex = 16
        Me.LayerStatusLabel.Text = "Select Output Polyline File Name and Path:"
        Me.LayerStatusLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerPromptLabel.Name = "labS0"
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = "Select Polygon Layer:"
        '
        'FieldPage
        '
        Me.FieldPage.BackEnabled = True
        Me.FieldPage.Controls.Add(Me.cmbField)
        Me.FieldPage.Controls.Add(Me.FieldLabel)
        Me.FieldPage.Controls.Add(Me.FuzzyUnitsLabel)
        Me.FieldPage.Controls.Add(Me.FuzzyResetButton)
        Me.FieldPage.Controls.Add(Me.FuzzyTextBox)
        Me.FieldPage.Controls.Add(Me.Label2)
        Me.FieldPage.FinishEnabled = True
        Me.FieldPage.HelpText = "Enter Fuzzy Tolerance using the same units type, and select the field to identify" & _
            " each polyline."
        Me.FieldPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldPage.Name = "WizardPage2"
        Me.FieldPage.NextEnabled = False
        Me.FieldPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldPage.TabIndex = 22
        Me.FieldPage.TabStop = False
        '
        'cmbField
        '
        Me.cmbField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbField.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbField.Location = New System.Drawing.Point(18, 140)
        Me.cmbField.Name = "cmbField"
        Me.cmbField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbField.Size = New System.Drawing.Size(251, 22)
        Me.cmbField.TabIndex = 27
        '
        'FieldLabel
        '
        Me.FieldLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FieldLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FieldLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldLabel.Location = New System.Drawing.Point(16, 105)
        Me.FieldLabel.Name = "labS2"
        Me.FieldLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FieldLabel.Size = New System.Drawing.Size(220, 17)
        Me.FieldLabel.TabIndex = 26
        Me.FieldLabel.Text = "Select field to identify each polyline:"
        '
        'FuzzyUnitsLabel
        '
        Me.FuzzyUnitsLabel.AutoSize = True
        Me.FuzzyUnitsLabel.Location = New System.Drawing.Point(124, 63)
        Me.FuzzyUnitsLabel.Name = "lblFuzzyUnits"
        Me.FuzzyUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.FuzzyUnitsLabel.TabIndex = 25
        Me.FuzzyUnitsLabel.Text = "Units"
        '
        'FuzzyResetButton
        '
        Me.FuzzyResetButton.Location = New System.Drawing.Point(206, 60)
        Me.FuzzyResetButton.Name = "btnFuzzyReset"
        Me.FuzzyResetButton.Size = New System.Drawing.Size(73, 20)
        Me.FuzzyResetButton.TabIndex = 20
        Me.FuzzyResetButton.Text = "Reset"
        Me.FuzzyResetButton.UseVisualStyleBackColor = True
        '
        'FuzzyTextBox
        '
        Me.FuzzyTextBox.Location = New System.Drawing.Point(18, 60)
        Me.FuzzyTextBox.Name = "txtFuzzy"
        Me.FuzzyTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FuzzyTextBox.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Enter Fuzzy Tolerance:"
        '
        'OverlapPage
        '
        Me.OverlapPage.BackEnabled = True
        Me.OverlapPage.Controls.Add(Me.cmdOverlapShape)
        Me.OverlapPage.Controls.Add(Me.OverlapTextBox)
        Me.OverlapPage.Controls.Add(Me.labOverlaps)
        Me.OverlapPage.Controls.Add(Me.OverlapCheckBox)
        Me.OverlapPage.Controls.Add(Me.Label3)
        Me.OverlapPage.FinishEnabled = True
        Me.OverlapPage.HelpText = "(Optional) Specify a polyline layer to show overlaps."
        Me.OverlapPage.Location = New System.Drawing.Point(0, 50)
        Me.OverlapPage.Name = "WizardPage3"
        Me.OverlapPage.NextEnabled = False
        Me.OverlapPage.Size = New System.Drawing.Size(285, 200)
        Me.OverlapPage.TabIndex = 23
        Me.OverlapPage.TabStop = False
        '
        'cmdOverlapShape
        '
        Me.cmdOverlapShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOverlapShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOverlapShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOverlapShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOverlapShape.Image = CType(resources.GetObject("cmdOverlapShape.Image"), System.Drawing.Image)
        Me.cmdOverlapShape.Location = New System.Drawing.Point(244, 140)
        Me.cmdOverlapShape.Name = "cmdOverlapShape"
        Me.cmdOverlapShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOverlapShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdOverlapShape.TabIndex = 26
        Me.cmdOverlapShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOverlapShape.UseVisualStyleBackColor = False
        Me.cmdOverlapShape.Visible = False
        '
        'OverlapTextBox
        '
        Me.OverlapTextBox.Location = New System.Drawing.Point(18, 140)
        Me.OverlapTextBox.Name = "txtOverlaps"
        Me.OverlapTextBox.Size = New System.Drawing.Size(220, 20)
        Me.OverlapTextBox.TabIndex = 25
        Me.OverlapTextBox.Visible = False
        '
        'labOverlaps
        '
        Me.labOverlaps.BackColor = System.Drawing.SystemColors.Control
        Me.labOverlaps.Cursor = System.Windows.Forms.Cursors.Default
        Me.labOverlaps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labOverlaps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labOverlaps.Location = New System.Drawing.Point(15, 105)
        Me.labOverlaps.Name = "labOverlaps"
        Me.labOverlaps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labOverlaps.Size = New System.Drawing.Size(254, 20)
        Me.labOverlaps.TabIndex = 24
        Me.labOverlaps.Text = "Select Overlaps Shapefile Name and Path:"
        Me.labOverlaps.Visible = False
        '
        'OverlapCheckBox
        '
        Me.OverlapCheckBox.AutoSize = True
        Me.OverlapCheckBox.Location = New System.Drawing.Point(40, 55)
        Me.OverlapCheckBox.Name = "chkOverlaps"
        Me.OverlapCheckBox.Size = New System.Drawing.Size(131, 17)
        Me.OverlapCheckBox.TabIndex = 23
        Me.OverlapCheckBox.Text = "Find overlaps shapefile"
        Me.OverlapCheckBox.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(217, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Find polyline overlaps:"
        '
        'PolygonToPolylineAdvancedWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PolygonToPolylineAdvancedWizard"
        Me.Text = "Polygon Boundary to Polyline Adv"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.FieldPage.ResumeLayout(False)
        Me.FieldPage.PerformLayout()
        Me.OverlapPage.ResumeLayout(False)
        Me.OverlapPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents FieldPage As NorlaTro.WizardPage
    Friend WithEvents OverlapPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents LayerStatusLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Friend WithEvents FuzzyResetButton As System.Windows.Forms.Button
    Friend WithEvents FuzzyTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents cmdOverlapShape As System.Windows.Forms.Button
    Friend WithEvents OverlapTextBox As System.Windows.Forms.TextBox
    Public WithEvents labOverlaps As System.Windows.Forms.Label
    Friend WithEvents OverlapCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FuzzyUnitsLabel As System.Windows.Forms.Label
    Public WithEvents cmbField As System.Windows.Forms.ComboBox
    Public WithEvents FieldLabel As System.Windows.Forms.Label
End Class
End Namespace
