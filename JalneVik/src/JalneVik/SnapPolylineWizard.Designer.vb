Imports NorlaTro
Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SnapPolylineWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SnapPolylineWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.SecondLayerCombo = New System.Windows.Forms.ComboBox
        Me.SecondLayerLabel = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.FirstLayerCombo = New System.Windows.Forms.ComboBox
        Me.ResultLabel = New System.Windows.Forms.Label
        Me.FirstLayerLabel = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.TargetGroup = New System.Windows.Forms.GroupBox
        Me.VertexEdgeOption = New System.Windows.Forms.RadioButton
        Me.EdgeOption = New System.Windows.Forms.RadioButton
        Me.VertexOption = New System.Windows.Forms.RadioButton
        Me.SnapModeGroup = New System.Windows.Forms.GroupBox
        Me.InsertOption = New System.Windows.Forms.RadioButton
        Me.VerticesOption = New System.Windows.Forms.RadioButton
        Me.NodesOption = New System.Windows.Forms.RadioButton
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceText = New System.Windows.Forms.TextBox
        Me.ToleranceLabel = New System.Windows.Forms.Label
        Me.SnapZCheck = New System.Windows.Forms.CheckBox
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.TargetGroup.SuspendLayout()
        Me.SnapModeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = "Buffer of Linear Features"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.SecondLayerCombo)
        Me.ResultPage.Controls.Add(Me.SecondLayerLabel)
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.FirstLayerCombo)
        Me.ResultPage.Controls.Add(Me.ResultLabel)
        Me.ResultPage.Controls.Add(Me.FirstLayerLabel)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = "Options and default settings in this dialog box are based on Data Frame unit."
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "WizardPage1"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'SecondLayerCombo
        '
        Me.SecondLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.SecondLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondLayerCombo.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecondLayerCombo.Location = New System.Drawing.Point(15, 100)
        Me.SecondLayerCombo.Name = "cmbLay1"
        Me.SecondLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.SecondLayerCombo.TabIndex = 22
        Me.SecondLayerCombo.Visible = False
        '
        'SecondLayerLabel
        '
        Me.SecondLayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SecondLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLayerLabel.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SecondLayerLabel.Location = New System.Drawing.Point(15, 80)
        Me.SecondLayerLabel.Name = "labS1"
        Me.SecondLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLayerLabel.Size = New System.Drawing.Size(254, 17)
        Me.SecondLayerLabel.TabIndex = 21
        Me.SecondLayerLabel.Text = "Snap Polylines"
        Me.SecondLayerLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 154)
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
        Me.txtResult.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 155)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'FirstLayerCombo
        '
        Me.FirstLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.FirstLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.FirstLayerCombo.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FirstLayerCombo.Location = New System.Drawing.Point(15, 45)
        Me.FirstLayerCombo.Name = "cmbLay"
        Me.FirstLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FirstLayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.FirstLayerCombo.TabIndex = 17
        '
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 135)
        Me.ResultLabel.Name = "labS2"
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 16
        Me.ResultLabel.Text = "Save Result To"
        Me.ResultLabel.Visible = False
        '
        'FirstLayerLabel
        '
        Me.FirstLayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FirstLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FirstLayerLabel.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FirstLayerLabel.Location = New System.Drawing.Point(15, 25)
        Me.FirstLayerLabel.Name = "labS0"
        Me.FirstLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FirstLayerLabel.Size = New System.Drawing.Size(213, 17)
        Me.FirstLayerLabel.TabIndex = 15
        Me.FirstLayerLabel.Text = "SnapTo Line"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.SnapZCheck)
        Me.OptionsPage.Controls.Add(Me.TargetGroup)
        Me.OptionsPage.Controls.Add(Me.SnapModeGroup)
        Me.OptionsPage.Controls.Add(Me.UnitsLabel)
        Me.OptionsPage.Controls.Add(Me.ToleranceText)
        Me.OptionsPage.Controls.Add(Me.ToleranceLabel)
        Me.OptionsPage.FinishEnabled = False
        Me.OptionsPage.HelpText = "Options and default settings in this dialog box are based on Data Frame unit."
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 22
        Me.OptionsPage.TabStop = False
        '
        'TargetGroup
        '
        Me.TargetGroup.Controls.Add(Me.VertexEdgeOption)
        Me.TargetGroup.Controls.Add(Me.EdgeOption)
        Me.TargetGroup.Controls.Add(Me.VertexOption)
        Me.TargetGroup.Location = New System.Drawing.Point(6, 102)
        Me.TargetGroup.Name = "fraOptions2"
        Me.TargetGroup.Size = New System.Drawing.Size(273, 43)
        Me.TargetGroup.TabIndex = 37
        Me.TargetGroup.TabStop = False
        Me.TargetGroup.Text = "Only Snap End Point to "
        '
        'VertexEdgeOption
        '
        Me.VertexEdgeOption.AutoSize = True
        Me.VertexEdgeOption.Checked = True
        Me.VertexEdgeOption.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VertexEdgeOption.Location = New System.Drawing.Point(156, 20)
        Me.VertexEdgeOption.Name = "opVE"
        Me.VertexEdgeOption.Size = New System.Drawing.Size(117, 17)
        Me.VertexEdgeOption.TabIndex = 2
        Me.VertexEdgeOption.TabStop = True
        Me.VertexEdgeOption.Text = "Edge and Vertex"
        Me.VertexEdgeOption.UseVisualStyleBackColor = True
        '
        'EdgeOption
        '
        Me.EdgeOption.AutoSize = True
        Me.EdgeOption.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EdgeOption.Location = New System.Drawing.Point(67, 20)
        Me.EdgeOption.Name = "opE1"
        Me.EdgeOption.Size = New System.Drawing.Size(89, 17)
        Me.EdgeOption.TabIndex = 1
        Me.EdgeOption.TabStop = True
        Me.EdgeOption.Text = "Edge Only"
        Me.EdgeOption.UseVisualStyleBackColor = True
        '
        'VertexOption
        '
        Me.VertexOption.AutoSize = True
        Me.VertexOption.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VertexOption.Location = New System.Drawing.Point(6, 20)
        Me.VertexOption.Name = "opV1"
        Me.VertexOption.Size = New System.Drawing.Size(63, 17)
        Me.VertexOption.TabIndex = 0
        Me.VertexOption.TabStop = True
        Me.VertexOption.Text = "Vertex"
        Me.VertexOption.UseVisualStyleBackColor = True
        '
        'SnapModeGroup
        '
        Me.SnapModeGroup.Controls.Add(Me.InsertOption)
        Me.SnapModeGroup.Controls.Add(Me.VerticesOption)
        Me.SnapModeGroup.Controls.Add(Me.NodesOption)
        Me.SnapModeGroup.Location = New System.Drawing.Point(6, 55)
        Me.SnapModeGroup.Name = "fraOptions1"
        Me.SnapModeGroup.Size = New System.Drawing.Size(273, 43)
        Me.SnapModeGroup.TabIndex = 36
        Me.SnapModeGroup.TabStop = False
        Me.SnapModeGroup.Text = "Choose from"
        '
        'InsertOption
        '
        Me.InsertOption.AutoSize = True
        Me.InsertOption.Checked = True
        Me.InsertOption.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InsertOption.Location = New System.Drawing.Point(150, 20)
        Me.InsertOption.Name = "opInsert"
        Me.InsertOption.Size = New System.Drawing.Size(117, 17)
        Me.InsertOption.TabIndex = 2
        Me.InsertOption.TabStop = True
        Me.InsertOption.Text = "Inserted Vertices"
        Me.InsertOption.UseVisualStyleBackColor = True
        '
        'VerticesOption
        '
        Me.VerticesOption.AutoSize = True
        Me.VerticesOption.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VerticesOption.Location = New System.Drawing.Point(74, 20)
        Me.VerticesOption.Name = "opVertices"
        Me.VerticesOption.Size = New System.Drawing.Size(63, 17)
        Me.VerticesOption.TabIndex = 1
        Me.VerticesOption.TabStop = True
        Me.VerticesOption.Text = "Vertex"
        Me.VerticesOption.UseVisualStyleBackColor = True
        '
        'NodesOption
        '
        Me.NodesOption.AutoSize = True
        Me.NodesOption.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodesOption.Location = New System.Drawing.Point(6, 20)
        Me.NodesOption.Name = "opNodes"
        Me.NodesOption.Size = New System.Drawing.Size(56, 17)
        Me.NodesOption.TabIndex = 0
        Me.NodesOption.TabStop = True
        Me.NodesOption.Text = "Node"
        Me.NodesOption.UseVisualStyleBackColor = True
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(208, 33)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 35
        Me.UnitsLabel.Text = "Units"
        '
        'ToleranceText
        '
        Me.ToleranceText.BackColor = System.Drawing.SystemColors.Window
        Me.ToleranceText.Location = New System.Drawing.Point(18, 30)
        Me.ToleranceText.Name = "txtTolerance"
        Me.ToleranceText.Size = New System.Drawing.Size(184, 20)
        Me.ToleranceText.TabIndex = 34
        '
        'ToleranceLabel
        '
        Me.ToleranceLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ToleranceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ToleranceLabel.Font = New System.Drawing.Font("ו", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToleranceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToleranceLabel.Location = New System.Drawing.Point(15, 15)
        Me.ToleranceLabel.Name = "labS3"
        Me.ToleranceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToleranceLabel.Size = New System.Drawing.Size(217, 17)
        Me.ToleranceLabel.TabIndex = 33
        Me.ToleranceLabel.Text = "Snap Range"
        '
        'SnapZCheck
        '
        Me.SnapZCheck.AutoSize = True
        Me.SnapZCheck.Location = New System.Drawing.Point(15, 161)
        Me.SnapZCheck.Name = "chkSnapZ"
        Me.SnapZCheck.Size = New System.Drawing.Size(226, 17)
        Me.SnapZCheck.TabIndex = 38
        Me.SnapZCheck.Text = "Snap Z values if applicable (polyline only)"
        Me.SnapZCheck.UseVisualStyleBackColor = True
        '
        'SnapPolylineWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SnapPolylineWizard"
        Me.Text = "Snap Polylines"
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.TargetGroup.ResumeLayout(False)
        Me.TargetGroup.PerformLayout()
        Me.SnapModeGroup.ResumeLayout(False)
        Me.SnapModeGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents FirstLayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
    Public WithEvents FirstLayerLabel As System.Windows.Forms.Label
    Public WithEvents SecondLayerLabel As System.Windows.Forms.Label
    Public WithEvents SecondLayerCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceText As System.Windows.Forms.TextBox
    Public WithEvents ToleranceLabel As System.Windows.Forms.Label
    Friend WithEvents SnapModeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InsertOption As System.Windows.Forms.RadioButton
    Friend WithEvents VerticesOption As System.Windows.Forms.RadioButton
    Friend WithEvents NodesOption As System.Windows.Forms.RadioButton
    Friend WithEvents TargetGroup As System.Windows.Forms.GroupBox
    Friend WithEvents VertexEdgeOption As System.Windows.Forms.RadioButton
    Friend WithEvents EdgeOption As System.Windows.Forms.RadioButton
    Friend WithEvents VertexOption As System.Windows.Forms.RadioButton
    Friend WithEvents SnapZCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
