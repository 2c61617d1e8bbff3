Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanGapsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanGapsWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.FuzzyPage = New NorlaTro.WizardPage
        Me.CleanCheckBox = New System.Windows.Forms.CheckBox
        Me.FuzzyUnitsLabel = New System.Windows.Forms.Label
        Me.FuzzyResetButton = New System.Windows.Forms.Button
        Me.FuzzyTextBox = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.WizardControl.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.FuzzyPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.ResultPage)
        Me.WizardControl.Controls.Add(Me.FuzzyPage)
        Me.WizardControl.HelpTitle = "Parameters"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.ResultPage)
        Me.WizardControl.Pages.Add(Me.FuzzyPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.cmbLay)
        Me.ResultPage.Controls.Add(Me.labS1)
        Me.ResultPage.Controls.Add(Me.labS0)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = "Splitter Layer ..."
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "WizardPage1"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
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
        Me.labS1.Text = "Layer Name for the resulting Polygon Layer ..."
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
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Polygon Layer to clean ..."
        '
        'FuzzyPage
        '
        Me.FuzzyPage.BackEnabled = True
        Me.FuzzyPage.Controls.Add(Me.CleanCheckBox)
        Me.FuzzyPage.Controls.Add(Me.FuzzyUnitsLabel)
        Me.FuzzyPage.Controls.Add(Me.FuzzyResetButton)
        Me.FuzzyPage.Controls.Add(Me.FuzzyTextBox)
        Me.FuzzyPage.Controls.Add(Me.labS2)
        Me.FuzzyPage.FinishEnabled = False
        Me.FuzzyPage.HelpText = "Choose a Search Radius ( Tolerance ) ..."
        Me.FuzzyPage.Location = New System.Drawing.Point(0, 50)
        Me.FuzzyPage.Name = "WizardPage2"
        Me.FuzzyPage.NextEnabled = False
        Me.FuzzyPage.Size = New System.Drawing.Size(285, 200)
        Me.FuzzyPage.TabIndex = 22
        Me.FuzzyPage.TabStop = False
        '
        'CleanCheckBox
        '
        Me.CleanCheckBox.AutoSize = True
        Me.CleanCheckBox.Location = New System.Drawing.Point(21, 93)
        Me.CleanCheckBox.Name = "ckbNoCheck"
        Me.CleanCheckBox.Size = New System.Drawing.Size(99, 17)
        Me.CleanCheckBox.TabIndex = 53
        Me.CleanCheckBox.Text = "Do not Check"
        Me.CleanCheckBox.UseVisualStyleBackColor = True
        '
        'FuzzyUnitsLabel
        '
        Me.FuzzyUnitsLabel.AutoSize = True
        Me.FuzzyUnitsLabel.Location = New System.Drawing.Point(127, 51)
        Me.FuzzyUnitsLabel.Name = "lblFuzzyUnits"
        Me.FuzzyUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.FuzzyUnitsLabel.TabIndex = 52
        Me.FuzzyUnitsLabel.Text = "Units"
        '
        'FuzzyResetButton
        '
        Me.FuzzyResetButton.Location = New System.Drawing.Point(209, 48)
        Me.FuzzyResetButton.Name = "btnFuzzyReset"
        Me.FuzzyResetButton.Size = New System.Drawing.Size(63, 20)
        Me.FuzzyResetButton.TabIndex = 51
        Me.FuzzyResetButton.Text = "Reset"
        Me.FuzzyResetButton.UseVisualStyleBackColor = True
        '
        'FuzzyTextBox
        '
        Me.FuzzyTextBox.Location = New System.Drawing.Point(21, 48)
        Me.FuzzyTextBox.Name = "txtFuzzy"
        Me.FuzzyTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FuzzyTextBox.TabIndex = 50
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(18, 26)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(187, 17)
        Me.labS2.TabIndex = 49
        Me.labS2.Text = "Choose a Search Radius ( Cluster Tolerance )"
        '
        'CleanGapsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "CleanGapsWizard"
        Me.Text = "Clean Gaps"
        Me.WizardControl.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.FuzzyPage.ResumeLayout(False)
        Me.FuzzyPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents FuzzyPage As NorlaTro.WizardPage
    Friend WithEvents CleanCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FuzzyUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents FuzzyResetButton As System.Windows.Forms.Button
    Friend WithEvents FuzzyTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS2 As System.Windows.Forms.Label
End Class
End Namespace
