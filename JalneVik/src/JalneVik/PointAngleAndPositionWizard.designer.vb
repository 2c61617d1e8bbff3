Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointAngleAndPositionWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointAngleAndPositionWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.PageOne = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.LayerComboBox = New System.Windows.Forms.ComboBox()
        Me.Source1Label = New System.Windows.Forms.Label()
        Me.Source0Label = New System.Windows.Forms.Label()
        Me.PageTwo = New NorlaTro.WizardPage()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.TargetLayerComboBox = New System.Windows.Forms.ComboBox()
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox()
        Me.labTolerance = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.PageOne.SuspendLayout()
        Me.PageTwo.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.PageOne)
        Me.MainWizard.Controls.Add(Me.PageTwo)
        Me.MainWizard.HelpTitle = "Point Angle and Position"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.PageOne)
        Me.MainWizard.Pages.Add(Me.PageTwo)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'PageOne
        '
        Me.PageOne.BackEnabled = True
        Me.PageOne.Controls.Add(Me.cmdResultShape)
        Me.PageOne.Controls.Add(Me.txtResult)
        Me.PageOne.Controls.Add(Me.LayerComboBox)
        Me.PageOne.Controls.Add(Me.Source1Label)
        Me.PageOne.Controls.Add(Me.Source0Label)
        Me.PageOne.FinishEnabled = False
        Me.PageOne.HelpText = "This wizard positions points at angles and distances relative to input points"
        Me.PageOne.Location = New System.Drawing.Point(0, 50)
        Me.PageOne.Name = "WizardPage1"
        Me.PageOne.NextEnabled = False
        Me.PageOne.Size = New System.Drawing.Size(285, 200)
        Me.PageOne.TabIndex = 21
        Me.PageOne.TabStop = False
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
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = "cmbLay"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'Source1Label
        '
        Me.Source1Label.BackColor = System.Drawing.SystemColors.Control
        Me.Source1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Source1Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Source1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Source1Label.Location = New System.Drawing.Point(15, 105)
        Me.Source1Label.Name = "labS1"
        Me.Source1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Source1Label.Size = New System.Drawing.Size(254, 17)
        Me.Source1Label.TabIndex = 16
        Me.Source1Label.Text = "Result shape file:"
        Me.Source1Label.Visible = False
        '
        'Source0Label
        '
        Me.Source0Label.BackColor = System.Drawing.SystemColors.Control
        Me.Source0Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Source0Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Source0Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Source0Label.Location = New System.Drawing.Point(15, 25)
        Me.Source0Label.Name = "labS0"
        Me.Source0Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Source0Label.Size = New System.Drawing.Size(177, 17)
        Me.Source0Label.TabIndex = 15
        Me.Source0Label.Text = "Select Point Layer :"
        '
        'PageTwo
        '
        Me.PageTwo.BackEnabled = True
        Me.PageTwo.Controls.Add(Me.UnitsLabel)
        Me.PageTwo.Controls.Add(Me.TargetLayerComboBox)
        Me.PageTwo.Controls.Add(Me.ToleranceTextBox)
        Me.PageTwo.Controls.Add(Me.labTolerance)
        Me.PageTwo.Controls.Add(Me.Label3)
        Me.PageTwo.FinishEnabled = False
        Me.PageTwo.HelpText = "This wizard positions points at angles and distances relative to input points"
        Me.PageTwo.Location = New System.Drawing.Point(0, 50)
        Me.PageTwo.Name = "WizardPage2"
        Me.PageTwo.NextEnabled = False
        Me.PageTwo.Size = New System.Drawing.Size(285, 200)
        Me.PageTwo.TabIndex = 23
        Me.PageTwo.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(205, 143)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 30
        Me.UnitsLabel.Text = "units"
        Me.UnitsLabel.Visible = False
        '
        'TargetLayerComboBox
        '
        Me.TargetLayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.TargetLayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetLayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetLayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TargetLayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.TargetLayerComboBox.Name = "cmbLay1"
        Me.TargetLayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetLayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.TargetLayerComboBox.TabIndex = 27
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
        Me.labTolerance.Text = "Tolerance for Merge"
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
        Me.Label3.Text = "Select Snap Feature Layer :"
        '
        'PointAngleAndPositionWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PointAngleAndPositionWizard"
        Me.Text = "Point angle and position wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.PageOne.ResumeLayout(False)
        Me.PageOne.PerformLayout()
        Me.PageTwo.ResumeLayout(False)
        Me.PageTwo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents PageOne As NorlaTro.WizardPage
    Friend WithEvents PageTwo As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Source1Label As System.Windows.Forms.Label
    Public WithEvents Source0Label As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Public WithEvents labTolerance As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents TargetLayerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
End Class
End Namespace
