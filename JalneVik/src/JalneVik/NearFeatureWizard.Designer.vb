Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NearFeatureWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NearFeatureWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.SourcePage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.SourceLayerCombo = New System.Windows.Forms.ComboBox
        Me.SourceLayerLabel = New System.Windows.Forms.Label
        Me.SourceHeadingLabel = New System.Windows.Forms.Label
        Me.TolerancePage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.TargetLayerCombo = New System.Windows.Forms.ComboBox
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox
        Me.labTolerance = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.SourcePage.SuspendLayout()
        Me.TolerancePage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.SourcePage)
        Me.MainWizard.Controls.Add(Me.TolerancePage)
        Me.MainWizard.HelpTitle = "You can Help with Near Features Creation easly follow the step."
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.SourcePage)
        Me.MainWizard.Pages.Add(Me.TolerancePage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'SourcePage
        '
        Me.SourcePage.BackEnabled = True
        Me.SourcePage.Controls.Add(Me.cmdResultShape)
        Me.SourcePage.Controls.Add(Me.txtResult)
        Me.SourcePage.Controls.Add(Me.SourceLayerCombo)
        Me.SourcePage.Controls.Add(Me.SourceLayerLabel)
        Me.SourcePage.Controls.Add(Me.SourceHeadingLabel)
        Me.SourcePage.FinishEnabled = False
        Me.SourcePage.HelpText = "Select the Feature Class to update and the Feature Class from which the reference" & _
            " features came."
        Me.SourcePage.Location = New System.Drawing.Point(0, 50)
        Me.SourcePage.Name = "WizardPage1"
        Me.SourcePage.NextEnabled = False
        Me.SourcePage.Size = New System.Drawing.Size(285, 200)
        Me.SourcePage.TabIndex = 21
        Me.SourcePage.TabStop = False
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
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'SourceLayerCombo
        '
        Me.SourceLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.SourceLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.SourceLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceLayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SourceLayerCombo.Location = New System.Drawing.Point(15, 60)
        Me.SourceLayerCombo.Name = "cmbLay"
        Me.SourceLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceLayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.SourceLayerCombo.TabIndex = 17
        '
        'SourceLayerLabel
        '
        Me.SourceLayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SourceLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SourceLayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SourceLayerLabel.Location = New System.Drawing.Point(15, 105)
        Me.SourceLayerLabel.Name = "labS1"
        Me.SourceLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceLayerLabel.Size = New System.Drawing.Size(254, 17)
        Me.SourceLayerLabel.TabIndex = 16
        Me.SourceLayerLabel.Text = "Type a name for the new Shape file:"
        Me.SourceLayerLabel.Visible = False
        '
        'SourceHeadingLabel
        '
        Me.SourceHeadingLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SourceHeadingLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SourceHeadingLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceHeadingLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SourceHeadingLabel.Location = New System.Drawing.Point(15, 25)
        Me.SourceHeadingLabel.Name = "labS0"
        Me.SourceHeadingLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceHeadingLabel.Size = New System.Drawing.Size(177, 17)
        Me.SourceHeadingLabel.TabIndex = 15
        Me.SourceHeadingLabel.Text = "Select the layer to Update"
        '
        'TolerancePage
        '
        Me.TolerancePage.BackEnabled = True
        Me.TolerancePage.Controls.Add(Me.UnitsLabel)
        Me.TolerancePage.Controls.Add(Me.TargetLayerCombo)
        Me.TolerancePage.Controls.Add(Me.ToleranceTextBox)
        Me.TolerancePage.Controls.Add(Me.labTolerance)
        Me.TolerancePage.Controls.Add(Me.Label3)
        Me.TolerancePage.FinishEnabled = False
        Me.TolerancePage.HelpText = "Select the Feature Class to update and the Feature Class from which the reference" & _
            " features came."
        Me.TolerancePage.Location = New System.Drawing.Point(0, 50)
        Me.TolerancePage.Name = "WizardPage2"
        Me.TolerancePage.NextEnabled = False
        Me.TolerancePage.Size = New System.Drawing.Size(285, 200)
        Me.TolerancePage.TabIndex = 23
        Me.TolerancePage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(205, 143)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 30
        Me.UnitsLabel.Text = "Label1"
        Me.UnitsLabel.Visible = False
        '
        'TargetLayerCombo
        '
        Me.TargetLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.TargetLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetLayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TargetLayerCombo.Location = New System.Drawing.Point(15, 60)
        Me.TargetLayerCombo.Name = "cmbLay1"
        Me.TargetLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetLayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.TargetLayerCombo.TabIndex = 27
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ToleranceTextBox.Location = New System.Drawing.Point(15, 140)
        Me.ToleranceTextBox.Name = "txtTolerance"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(184, 20)
        Me.ToleranceTextBox.TabIndex = 25
        Me.ToleranceTextBox.Visible = False
        '
        'labTolerance
        '
        Me.labTolerance.BackColor = System.Drawing.SystemColors.Control
        Me.labTolerance.Cursor = System.Windows.Forms.Cursors.Default
        Me.labTolerance.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labTolerance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labTolerance.Location = New System.Drawing.Point(15, 105)
        Me.labTolerance.Name = "labTolerance"
        Me.labTolerance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labTolerance.Size = New System.Drawing.Size(217, 17)
        Me.labTolerance.TabIndex = 24
        Me.labTolerance.Text = "Type a Tolerance (in layer units):"
        Me.labTolerance.Visible = False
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
        Me.Label3.Text = "Select the Feature Class of reference"
        '
        'NearFeatureWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "NearFeatureWizard"
        Me.Text = "Near Features Creation"
        Me.MainWizard.ResumeLayout(False)
        Me.SourcePage.ResumeLayout(False)
        Me.SourcePage.PerformLayout()
        Me.TolerancePage.ResumeLayout(False)
        Me.TolerancePage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents SourcePage As NorlaTro.WizardPage
    Friend WithEvents TolerancePage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents SourceLayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents SourceLayerLabel As System.Windows.Forms.Label
    Public WithEvents SourceHeadingLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Public WithEvents labTolerance As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents TargetLayerCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
End Class
End Namespace
