Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DensifyWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DensifyWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.ResultLabel = New System.Windows.Forms.Label
        Me.LayerLabel = New System.Windows.Forms.Label
        Me.ParametersPage = New NorlaTro.WizardPage
        Me.SecondUnitsLabel = New System.Windows.Forms.Label
        Me.DeviationBox = New System.Windows.Forms.TextBox
        Me.DeviationLabel = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceBox = New System.Windows.Forms.TextBox
        Me.ToleranceLabel = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.ParametersPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.ParametersPage)
        Me.MainWizard.HelpTitle = "Densify selected feature class"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.ParametersPage)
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
        Me.LayerPage.Controls.Add(Me.ResultLabel)
        Me.LayerPage.Controls.Add(Me.LayerLabel)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = "Densify selected feature class"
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
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 105)
        Me.ResultLabel.Name = "labS1"
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 16
        Me.ResultLabel.Text = "Output densified shapefile"
        Me.ResultLabel.Visible = False
        '
        'LayerLabel
        '
        Me.LayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerLabel.Name = "labS0"
        Me.LayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerLabel.TabIndex = 15
        Me.LayerLabel.Text = "input line or polygon feature class"
        '
        'ParametersPage
        '
        Me.ParametersPage.BackEnabled = True
        Me.ParametersPage.Controls.Add(Me.SecondUnitsLabel)
        Me.ParametersPage.Controls.Add(Me.DeviationBox)
        Me.ParametersPage.Controls.Add(Me.DeviationLabel)
        Me.ParametersPage.Controls.Add(Me.UnitsLabel)
        Me.ParametersPage.Controls.Add(Me.ToleranceBox)
        Me.ParametersPage.Controls.Add(Me.ToleranceLabel)
        Me.ParametersPage.FinishEnabled = True
        Me.ParametersPage.HelpText = "Densify selected feature class"
        Me.ParametersPage.Location = New System.Drawing.Point(0, 50)
        Me.ParametersPage.Name = "WizardPage2"
        Me.ParametersPage.NextEnabled = False
        Me.ParametersPage.Size = New System.Drawing.Size(285, 200)
        Me.ParametersPage.TabIndex = 22
        Me.ParametersPage.TabStop = False
        '
        'SecondUnitsLabel
        '
        Me.SecondUnitsLabel.AutoSize = True
        Me.SecondUnitsLabel.Location = New System.Drawing.Point(146, 74)
        Me.SecondUnitsLabel.Name = "lblUnits1"
        Me.SecondUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.SecondUnitsLabel.TabIndex = 43
        Me.SecondUnitsLabel.Text = "Units"
        '
        'DeviationBox
        '
        Me.DeviationBox.Location = New System.Drawing.Point(18, 71)
        Me.DeviationBox.Name = "txtDeviation"
        Me.DeviationBox.Size = New System.Drawing.Size(122, 20)
        Me.DeviationBox.TabIndex = 42
        '
        'DeviationLabel
        '
        Me.DeviationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.DeviationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DeviationLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeviationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DeviationLabel.Location = New System.Drawing.Point(15, 56)
        Me.DeviationLabel.Name = "labS3"
        Me.DeviationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DeviationLabel.Size = New System.Drawing.Size(187, 17)
        Me.DeviationLabel.TabIndex = 41
        Me.DeviationLabel.Text = "Maximum Deviation"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(146, 34)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 25
        Me.UnitsLabel.Text = "Units"
        '
        'ToleranceBox
        '
        Me.ToleranceBox.Location = New System.Drawing.Point(18, 31)
        Me.ToleranceBox.Name = "txtTolerance"
        Me.ToleranceBox.Size = New System.Drawing.Size(122, 20)
        Me.ToleranceBox.TabIndex = 19
        '
        'ToleranceLabel
        '
        Me.ToleranceLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ToleranceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ToleranceLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToleranceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToleranceLabel.Location = New System.Drawing.Point(15, 16)
        Me.ToleranceLabel.Name = "labS2"
        Me.ToleranceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToleranceLabel.Size = New System.Drawing.Size(187, 17)
        Me.ToleranceLabel.TabIndex = 18
        Me.ToleranceLabel.Text = "Maximum Distance Between Vertices"
        '
        'DensifyWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "DensifyWizard"
        Me.Text = "Densify Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.ParametersPage.ResumeLayout(False)
        Me.ParametersPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents ParametersPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
    Public WithEvents LayerLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceBox As System.Windows.Forms.TextBox
    Public WithEvents ToleranceLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Public WithEvents DeviationLabel As System.Windows.Forms.Label
    Friend WithEvents SecondUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents DeviationBox As System.Windows.Forms.TextBox
End Class
End Namespace
