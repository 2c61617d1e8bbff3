Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BufferPolylinesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BufferPolylinesWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.LayerPage = New NorlaTro.WizardPage()
        Me.DistanceGroup = New System.Windows.Forms.GroupBox()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.FieldCombo = New System.Windows.Forms.ComboBox()
        Me.NumericFieldCheck = New System.Windows.Forms.CheckBox()
        Me.BufferDistanceBox = New System.Windows.Forms.TextBox()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.OptionsPage = New NorlaTro.WizardPage()
        Me.DissolveCheck = New System.Windows.Forms.CheckBox()
        Me.SideOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.SideTwoOption = New System.Windows.Forms.RadioButton()
        Me.SideOneOption = New System.Windows.Forms.RadioButton()
        Me.SideZeroOption = New System.Windows.Forms.RadioButton()
        Me.CapOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.FlatOption = New System.Windows.Forms.RadioButton()
        Me.RoundOption = New System.Windows.Forms.RadioButton()
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.DistanceGroup.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.SideOptionsGroup.SuspendLayout()
        Me.CapOptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = App.ResourceLoader.GetString(42396)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.DistanceGroup)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = False
        Me.LayerPage.HelpText = App.ResourceLoader.GetString(211843)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'DistanceGroup
        '
        Me.DistanceGroup.Controls.Add(Me.UnitsLabel)
        Me.DistanceGroup.Controls.Add(Me.FieldCombo)
        Me.DistanceGroup.Controls.Add(Me.NumericFieldCheck)
        Me.DistanceGroup.Controls.Add(Me.BufferDistanceBox)
        Me.DistanceGroup.Location = New System.Drawing.Point(6, 118)
        Me.DistanceGroup.Name = "GroupBox3"
        Me.DistanceGroup.Size = New System.Drawing.Size(273, 70)
        Me.DistanceGroup.TabIndex = 31
        Me.DistanceGroup.TabStop = False
        Me.DistanceGroup.Text = "Buffer distance"
        Me.DistanceGroup.Visible = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(148, 22)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 6
        Me.UnitsLabel.Text = "mts"
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(151, 43)
        Me.FieldCombo.Name = "lstFields"
        Me.FieldCombo.Size = New System.Drawing.Size(100, 21)
        Me.FieldCombo.TabIndex = 5
        Me.FieldCombo.Visible = False
        '
        'NumericFieldCheck
        '
        Me.NumericFieldCheck.AutoSize = True
        Me.NumericFieldCheck.Location = New System.Drawing.Point(19, 45)
        Me.NumericFieldCheck.Name = "chkNumField"
        Me.NumericFieldCheck.Size = New System.Drawing.Size(71, 17)
        Me.NumericFieldCheck.TabIndex = 4
        Me.NumericFieldCheck.Text = "Use Field:"
        Me.NumericFieldCheck.UseVisualStyleBackColor = True
        '
        'BufferDistanceBox
        '
        Me.BufferDistanceBox.Location = New System.Drawing.Point(19, 19)
        Me.BufferDistanceBox.Name = "txtBufferDistance"
        Me.BufferDistanceBox.Size = New System.Drawing.Size(87, 20)
        Me.BufferDistanceBox.TabIndex = 3
        Me.BufferDistanceBox.Text = "215"
        Me.BufferDistanceBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
        Me.txtResult.Location = New System.Drawing.Point(18, 91)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 36)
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
        Me.labS1.Location = New System.Drawing.Point(15, 71)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Select the layer to process"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select a layer to modify"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.DissolveCheck)
        Me.OptionsPage.Controls.Add(Me.SideOptionsGroup)
        Me.OptionsPage.Controls.Add(Me.CapOptionsGroup)
        Me.OptionsPage.FinishEnabled = False
        Me.OptionsPage.HelpText = App.ResourceLoader.GetString(212023)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 22
        Me.OptionsPage.TabStop = False
        '
        'DissolveCheck
        '
        Me.DissolveCheck.AutoSize = True
        Me.DissolveCheck.Location = New System.Drawing.Point(25, 155)
        Me.DissolveCheck.Name = "chkDissolve"
        Me.DissolveCheck.Size = New System.Drawing.Size(164, 17)
        Me.DissolveCheck.TabIndex = 29
        Me.DissolveCheck.Text = "Dissolve transversal boundaries"
        Me.DissolveCheck.UseVisualStyleBackColor = True
        '
        'SideOptionsGroup
        '
        Me.SideOptionsGroup.Controls.Add(Me.SideTwoOption)
        Me.SideOptionsGroup.Controls.Add(Me.SideOneOption)
        Me.SideOptionsGroup.Controls.Add(Me.SideZeroOption)
        Me.SideOptionsGroup.Location = New System.Drawing.Point(6, 88)
        Me.SideOptionsGroup.Name = "GroupBox2"
        Me.SideOptionsGroup.Size = New System.Drawing.Size(269, 46)
        Me.SideOptionsGroup.TabIndex = 28
        Me.SideOptionsGroup.TabStop = False
        Me.SideOptionsGroup.Text = "Buffer each feature on the"
        '
        'SideTwoOption
        '
        Me.SideTwoOption.AutoSize = True
        Me.SideTwoOption.Location = New System.Drawing.Point(201, 19)
        Me.SideTwoOption.Name = "opSide2"
        Me.SideTwoOption.Size = New System.Drawing.Size(50, 17)
        Me.SideTwoOption.TabIndex = 2
        Me.SideTwoOption.Text = "Right"
        Me.SideTwoOption.UseVisualStyleBackColor = True
        '
        'SideOneOption
        '
        Me.SideOneOption.AutoSize = True
        Me.SideOneOption.Location = New System.Drawing.Point(112, 19)
        Me.SideOneOption.Name = "opSide1"
        Me.SideOneOption.Size = New System.Drawing.Size(43, 17)
        Me.SideOneOption.TabIndex = 1
        Me.SideOneOption.Text = "Left"
        Me.SideOneOption.UseVisualStyleBackColor = True
        '
        'SideZeroOption
        '
        Me.SideZeroOption.AutoSize = True
        Me.SideZeroOption.Checked = True
        Me.SideZeroOption.Location = New System.Drawing.Point(19, 19)
        Me.SideZeroOption.Name = "opSide0"
        Me.SideZeroOption.Size = New System.Drawing.Size(47, 17)
        Me.SideZeroOption.TabIndex = 0
        Me.SideZeroOption.TabStop = True
        Me.SideZeroOption.Text = "Both"
        Me.SideZeroOption.UseVisualStyleBackColor = True
        '
        'CapOptionsGroup
        '
        Me.CapOptionsGroup.Controls.Add(Me.FlatOption)
        Me.CapOptionsGroup.Controls.Add(Me.RoundOption)
        Me.CapOptionsGroup.Location = New System.Drawing.Point(6, 19)
        Me.CapOptionsGroup.Name = "GroupBox1"
        Me.CapOptionsGroup.Size = New System.Drawing.Size(273, 53)
        Me.CapOptionsGroup.TabIndex = 27
        Me.CapOptionsGroup.TabStop = False
        Me.CapOptionsGroup.Text = "Line end type"
        '
        'FlatOption
        '
        Me.FlatOption.AutoSize = True
        Me.FlatOption.Location = New System.Drawing.Point(201, 30)
        Me.FlatOption.Name = "opFlat"
        Me.FlatOption.Size = New System.Drawing.Size(42, 17)
        Me.FlatOption.TabIndex = 1
        Me.FlatOption.Text = "Flat"
        Me.FlatOption.UseVisualStyleBackColor = True
        '
        'RoundOption
        '
        Me.RoundOption.AutoSize = True
        Me.RoundOption.Checked = True
        Me.RoundOption.Location = New System.Drawing.Point(112, 30)
        Me.RoundOption.Name = "opRound"
        Me.RoundOption.Size = New System.Drawing.Size(57, 17)
        Me.RoundOption.TabIndex = 0
        Me.RoundOption.TabStop = True
        Me.RoundOption.Text = "Round"
        Me.RoundOption.UseVisualStyleBackColor = True
        '
        'BufferPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "BufferPolylinesWizard"
        Me.Text = "Buffer Polylines Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.DistanceGroup.ResumeLayout(False)
        Me.DistanceGroup.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.SideOptionsGroup.ResumeLayout(False)
        Me.SideOptionsGroup.PerformLayout()
        Me.CapOptionsGroup.ResumeLayout(False)
        Me.CapOptionsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents SideOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CapOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SideTwoOption As System.Windows.Forms.RadioButton
    Friend WithEvents SideOneOption As System.Windows.Forms.RadioButton
    Friend WithEvents SideZeroOption As System.Windows.Forms.RadioButton
    Friend WithEvents FlatOption As System.Windows.Forms.RadioButton
    Friend WithEvents RoundOption As System.Windows.Forms.RadioButton
    Friend WithEvents DistanceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents NumericFieldCheck As System.Windows.Forms.CheckBox
    Friend WithEvents BufferDistanceBox As System.Windows.Forms.TextBox
    Friend WithEvents DissolveCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
