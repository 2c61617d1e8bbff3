Imports App
Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointsOnPolylinesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointsOnPolylinesWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.LayerPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.LayerComboBox = New System.Windows.Forms.ComboBox()
        Me.ResultHintLabel = New System.Windows.Forms.Label()
        Me.LayerHintLabel = New System.Windows.Forms.Label()
        Me.OptionsPage = New NorlaTro.WizardPage()
        Me.ShapeOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.Side2Option = New System.Windows.Forms.RadioButton()
        Me.Side1Option = New System.Windows.Forms.RadioButton()
        Me.Side0Option = New System.Windows.Forms.RadioButton()
        Me.ToleranceGroup = New System.Windows.Forms.GroupBox()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox()
        Me.StationGroup = New System.Windows.Forms.GroupBox()
        Me.StationDistanceTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.ShapeOptionsGroup.SuspendLayout()
        Me.ToleranceGroup.SuspendLayout()
        Me.StationGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = ResourceLoader.ane(38171)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = ResourceLoader.ane(202133)
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.LayerComboBox)
        Me.LayerPage.Controls.Add(Me.ResultHintLabel)
        Me.LayerPage.Controls.Add(Me.LayerHintLabel)
        Me.LayerPage.FinishEnabled = True
        Me.LayerPage.HelpText = ResourceLoader.ane(211843)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = ResourceLoader.ane(202320)
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(ResourceLoader.ane(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
        Me.cmdResultShape.Name = ResourceLoader.ane(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = ResourceLoader.ane(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(18, 60)
        Me.LayerComboBox.Name = ResourceLoader.ane(202699)
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(251, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'ResultHintLabel
        '
        Me.ResultHintLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultHintLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultHintLabel.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultHintLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultHintLabel.Location = New System.Drawing.Point(15, 105)
        Me.ResultHintLabel.Name = ResourceLoader.ane(202639)
        Me.ResultHintLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultHintLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultHintLabel.TabIndex = 16
        Me.ResultHintLabel.Text = ResourceLoader.ane(204739)
        Me.ResultHintLabel.Visible = False
        '
        'LayerHintLabel
        '
        Me.LayerHintLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerHintLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerHintLabel.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerHintLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerHintLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerHintLabel.Name = ResourceLoader.ane(202712)
        Me.LayerHintLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerHintLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerHintLabel.TabIndex = 15
        Me.LayerHintLabel.Text = ResourceLoader.ane(221012)
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.ShapeOptionsGroup)
        Me.OptionsPage.Controls.Add(Me.ToleranceGroup)
        Me.OptionsPage.Controls.Add(Me.StationGroup)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = ResourceLoader.ane(212023)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = ResourceLoader.ane(202774)
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 22
        Me.OptionsPage.TabStop = False
        '
        'ShapeOptionsGroup
        '
        Me.ShapeOptionsGroup.Controls.Add(Me.Side2Option)
        Me.ShapeOptionsGroup.Controls.Add(Me.Side1Option)
        Me.ShapeOptionsGroup.Controls.Add(Me.Side0Option)
        Me.ShapeOptionsGroup.Location = New System.Drawing.Point(6, 136)
        Me.ShapeOptionsGroup.Name = ResourceLoader.ane(249059)
        Me.ShapeOptionsGroup.Size = New System.Drawing.Size(269, 58)
        Me.ShapeOptionsGroup.TabIndex = 28
        Me.ShapeOptionsGroup.TabStop = False
        Me.ShapeOptionsGroup.Text = ResourceLoader.ane(261207)
        '
        'Side2Option
        '
        Me.Side2Option.AutoSize = True
        Me.Side2Option.Location = New System.Drawing.Point(200, 28)
        Me.Side2Option.Name = ResourceLoader.ane(261274)
        Me.Side2Option.Size = New System.Drawing.Size(50, 17)
        Me.Side2Option.TabIndex = 2
        Me.Side2Option.Text = ResourceLoader.ane(55829)
        Me.Side2Option.UseVisualStyleBackColor = True
        '
        'Side1Option
        '
        Me.Side1Option.AutoSize = True
        Me.Side1Option.Location = New System.Drawing.Point(111, 28)
        Me.Side1Option.Name = ResourceLoader.ane(261289)
        Me.Side1Option.Size = New System.Drawing.Size(43, 17)
        Me.Side1Option.TabIndex = 1
        Me.Side1Option.Text = ResourceLoader.ane(55820)
        Me.Side1Option.UseVisualStyleBackColor = True
        '
        'Side0Option
        '
        Me.Side0Option.AutoSize = True
        Me.Side0Option.Checked = True
        Me.Side0Option.Location = New System.Drawing.Point(18, 28)
        Me.Side0Option.Name = ResourceLoader.ane(261304)
        Me.Side0Option.Size = New System.Drawing.Size(47, 17)
        Me.Side0Option.TabIndex = 0
        Me.Side0Option.TabStop = True
        Me.Side0Option.Text = ResourceLoader.ane(55840)
        Me.Side0Option.UseVisualStyleBackColor = True
        '
        'ToleranceGroup
        '
        Me.ToleranceGroup.Controls.Add(Me.UnitsLabel)
        Me.ToleranceGroup.Controls.Add(Me.ToleranceTextBox)
        Me.ToleranceGroup.Location = New System.Drawing.Point(6, 72)
        Me.ToleranceGroup.Name = ResourceLoader.ane(134535)
        Me.ToleranceGroup.Size = New System.Drawing.Size(273, 58)
        Me.ToleranceGroup.TabIndex = 27
        Me.ToleranceGroup.TabStop = False
        Me.ToleranceGroup.Text = ResourceLoader.ane(261319)
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(151, 27)
        Me.UnitsLabel.Name = ResourceLoader.ane(203077)
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 27
        Me.UnitsLabel.Text = ResourceLoader.ane(130108)
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(23, 24)
        Me.ToleranceTextBox.Name = ResourceLoader.ane(203094)
        Me.ToleranceTextBox.Size = New System.Drawing.Size(122, 20)
        Me.ToleranceTextBox.TabIndex = 26
        Me.ToleranceTextBox.Text = ResourceLoader.ane(74199)
        '
        'StationGroup
        '
        Me.StationGroup.Controls.Add(Me.StationDistanceTextBox)
        Me.StationGroup.Controls.Add(Me.Label1)
        Me.StationGroup.Location = New System.Drawing.Point(6, 17)
        Me.StationGroup.Name = ResourceLoader.ane(134238)
        Me.StationGroup.Size = New System.Drawing.Size(273, 46)
        Me.StationGroup.TabIndex = 26
        Me.StationGroup.TabStop = False
        Me.StationGroup.Text = ResourceLoader.ane(261424)
        '
        'StationDistanceTextBox
        '
        Me.StationDistanceTextBox.Location = New System.Drawing.Point(23, 20)
        Me.StationDistanceTextBox.Name = ResourceLoader.ane(261531)
        Me.StationDistanceTextBox.Size = New System.Drawing.Size(49, 20)
        Me.StationDistanceTextBox.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font(ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(87, 23)
        Me.Label1.Name = ResourceLoader.ane(136266)
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(163, 17)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = ResourceLoader.ane(261560)
        '
        'PointsOnPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = ResourceLoader.ane(261627)
        Me.Text = ResourceLoader.ane(261674)
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.ShapeOptionsGroup.ResumeLayout(False)
        Me.ShapeOptionsGroup.PerformLayout()
        Me.ToleranceGroup.ResumeLayout(False)
        Me.ToleranceGroup.PerformLayout()
        Me.StationGroup.ResumeLayout(False)
        Me.StationGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents ResultHintLabel As System.Windows.Forms.Label
    Public WithEvents LayerHintLabel As System.Windows.Forms.Label
    Friend WithEvents ShapeOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ToleranceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents StationDistanceTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Side2Option As System.Windows.Forms.RadioButton
    Friend WithEvents Side1Option As System.Windows.Forms.RadioButton
    Friend WithEvents Side0Option As System.Windows.Forms.RadioButton
End Class
End Namespace
