Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanDangleWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanDangleWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.TolerancePage = New NorlaTro.WizardPage
        Me.FuzzyResetButton = New System.Windows.Forms.Button
        Me.DanglingUnitsLabel = New System.Windows.Forms.Label
        Me.FuzzyUnitsLabel = New System.Windows.Forms.Label
        Me.NearestCheckBox = New System.Windows.Forms.CheckBox
        Me.NodeCheckBox = New System.Windows.Forms.CheckBox
        Me.DanglingToleranceBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.FuzzyTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.TolerancePage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.TolerancePage)
        Me.MainWizard.HelpTitle = "Description and suggestion"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.TolerancePage)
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
        Me.LayerPage.HelpText = "1. Select the feature class to clean dangles." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2. Press the ""Finish"" button."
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
        Me.cmdResultShape.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.cmbLay.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Result feature class name (shapefile)"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Input feature class"
        '
        'TolerancePage
        '
        Me.TolerancePage.BackEnabled = True
        Me.TolerancePage.Controls.Add(Me.FuzzyResetButton)
        Me.TolerancePage.Controls.Add(Me.DanglingUnitsLabel)
        Me.TolerancePage.Controls.Add(Me.FuzzyUnitsLabel)
        Me.TolerancePage.Controls.Add(Me.NearestCheckBox)
        Me.TolerancePage.Controls.Add(Me.NodeCheckBox)
        Me.TolerancePage.Controls.Add(Me.DanglingToleranceBox)
        Me.TolerancePage.Controls.Add(Me.Label1)
        Me.TolerancePage.Controls.Add(Me.FuzzyTextBox)
        Me.TolerancePage.Controls.Add(Me.Label2)
        Me.TolerancePage.FinishEnabled = True
        Me.TolerancePage.HelpText = App.ResourceLoader.GetString(212023)
        Me.TolerancePage.Location = New System.Drawing.Point(0, 50)
        Me.TolerancePage.Name = "WizardPage2"
        Me.TolerancePage.NextEnabled = False
        Me.TolerancePage.Size = New System.Drawing.Size(285, 200)
        Me.TolerancePage.TabIndex = 22
        Me.TolerancePage.TabStop = False
        '
        'FuzzyResetButton
        '
        Me.FuzzyResetButton.Location = New System.Drawing.Point(40, 62)
        Me.FuzzyResetButton.Name = "btnFuzzyReset"
        Me.FuzzyResetButton.Size = New System.Drawing.Size(100, 20)
        Me.FuzzyResetButton.TabIndex = 26
        Me.FuzzyResetButton.Text = "Reset"
        Me.FuzzyResetButton.UseVisualStyleBackColor = True
        '
        'DanglingUnitsLabel
        '
        Me.DanglingUnitsLabel.AutoSize = True
        Me.DanglingUnitsLabel.Location = New System.Drawing.Point(147, 120)
        Me.DanglingUnitsLabel.Name = "lblDanglingUnits"
        Me.DanglingUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.DanglingUnitsLabel.TabIndex = 25
        Me.DanglingUnitsLabel.Text = "meters"
        '
        'FuzzyUnitsLabel
        '
        Me.FuzzyUnitsLabel.AutoSize = True
        Me.FuzzyUnitsLabel.Location = New System.Drawing.Point(147, 39)
        Me.FuzzyUnitsLabel.Name = "lblFuzzyUnits"
        Me.FuzzyUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.FuzzyUnitsLabel.TabIndex = 24
        Me.FuzzyUnitsLabel.Text = "meters"
        '
        'NearestCheckBox
        '
        Me.NearestCheckBox.AutoSize = True
        Me.NearestCheckBox.Location = New System.Drawing.Point(40, 167)
        Me.NearestCheckBox.Name = "chkNearest"
        Me.NearestCheckBox.Size = New System.Drawing.Size(145, 17)
        Me.NearestCheckBox.TabIndex = 23
        Me.NearestCheckBox.Text = "Snap to Nearest Feature"
        Me.NearestCheckBox.UseVisualStyleBackColor = True
        '
        'NodeCheckBox
        '
        Me.NodeCheckBox.AutoSize = True
        Me.NodeCheckBox.Location = New System.Drawing.Point(40, 143)
        Me.NodeCheckBox.Name = "chkNode"
        Me.NodeCheckBox.Size = New System.Drawing.Size(134, 17)
        Me.NodeCheckBox.TabIndex = 22
        Me.NodeCheckBox.Text = "Only moved dangles"
        Me.NodeCheckBox.UseVisualStyleBackColor = True
        '
        'DanglingToleranceBox
        '
        Me.DanglingToleranceBox.Location = New System.Drawing.Point(40, 117)
        Me.DanglingToleranceBox.Name = "txtDanglingTol"
        Me.DanglingToleranceBox.Size = New System.Drawing.Size(100, 20)
        Me.DanglingToleranceBox.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(187, 17)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Dangling tolerance"
        '
        'FuzzyTextBox
        '
        Me.FuzzyTextBox.Location = New System.Drawing.Point(41, 36)
        Me.FuzzyTextBox.Name = "txtFuzzy"
        Me.FuzzyTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FuzzyTextBox.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Calibri", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Fuzzy tolerance"
        '
        'CleanDangleWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "CleanDangleWizard"
        Me.Text = "Clean dangle wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.TolerancePage.ResumeLayout(False)
        Me.TolerancePage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents TolerancePage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents FuzzyTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NearestCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NodeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DanglingToleranceBox As System.Windows.Forms.TextBox
    Friend WithEvents DanglingUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents FuzzyUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents FuzzyResetButton As System.Windows.Forms.Button
End Class
End Namespace
