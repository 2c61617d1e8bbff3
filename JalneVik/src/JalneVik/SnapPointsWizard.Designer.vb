Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SnapPointsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SnapPointsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.SecondLayerList = New System.Windows.Forms.ComboBox
        Me.Step1Label = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerList = New System.Windows.Forms.ComboBox
        Me.Step2Label = New System.Windows.Forms.Label
        Me.Step0Label = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.VertexEdgeOption = New System.Windows.Forms.RadioButton
        Me.EndpointOneOption = New System.Windows.Forms.RadioButton
        Me.VertexOneOption = New System.Windows.Forms.RadioButton
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceBox = New System.Windows.Forms.TextBox
        Me.Step3Label = New System.Windows.Forms.Label
        Me.SnapZCheckBox = New System.Windows.Forms.CheckBox
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Help"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.SecondLayerList)
        Me.FirstPage.Controls.Add(Me.Step1Label)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.LayerList)
        Me.FirstPage.Controls.Add(Me.Step2Label)
        Me.FirstPage.Controls.Add(Me.Step0Label)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "For more detail : see the help file."
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'SecondLayerList
        '
        Me.SecondLayerList.BackColor = System.Drawing.SystemColors.Window
        Me.SecondLayerList.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLayerList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondLayerList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLayerList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecondLayerList.Location = New System.Drawing.Point(15, 100)
        Me.SecondLayerList.Name = "cmbLay1"
        Me.SecondLayerList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLayerList.Size = New System.Drawing.Size(254, 22)
        Me.SecondLayerList.TabIndex = 21
        Me.SecondLayerList.Visible = False
        '
        'Step1Label
        '
        Me.Step1Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step1Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step1Label.Location = New System.Drawing.Point(15, 80)
        Me.Step1Label.Name = "labS1"
        Me.Step1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step1Label.Size = New System.Drawing.Size(254, 17)
        Me.Step1Label.TabIndex = 20
        Me.Step1Label.Text = "Choose the Snap Layer and press button for Output Polygon shapefile name."
        Me.Step1Label.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 155)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerList
        '
        Me.LayerList.BackColor = System.Drawing.SystemColors.Window
        Me.LayerList.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerList.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerList.Location = New System.Drawing.Point(15, 45)
        Me.LayerList.Name = "cmbLay"
        Me.LayerList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerList.Size = New System.Drawing.Size(254, 22)
        Me.LayerList.TabIndex = 17
        '
        'Step2Label
        '
        Me.Step2Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step2Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step2Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step2Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step2Label.Location = New System.Drawing.Point(15, 135)
        Me.Step2Label.Name = "labS2"
        Me.Step2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step2Label.Size = New System.Drawing.Size(254, 17)
        Me.Step2Label.TabIndex = 16
        Me.Step2Label.Text = "Output polygon shapefile name:"
        Me.Step2Label.Visible = False
        '
        'Step0Label
        '
        Me.Step0Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step0Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step0Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step0Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step0Label.Location = New System.Drawing.Point(15, 25)
        Me.Step0Label.Name = "labS0"
        Me.Step0Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step0Label.Size = New System.Drawing.Size(177, 17)
        Me.Step0Label.TabIndex = 15
        Me.Step0Label.Text = "Choose the Target Layer:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.SnapZCheckBox)
        Me.SecondPage.Controls.Add(Me.OptionsGroup)
        Me.SecondPage.Controls.Add(Me.UnitsLabel)
        Me.SecondPage.Controls.Add(Me.ToleranceBox)
        Me.SecondPage.Controls.Add(Me.Step3Label)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = "For more detail : see the help file."
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.VertexEdgeOption)
        Me.OptionsGroup.Controls.Add(Me.EndpointOneOption)
        Me.OptionsGroup.Controls.Add(Me.VertexOneOption)
        Me.OptionsGroup.Location = New System.Drawing.Point(6, 80)
        Me.OptionsGroup.Name = "fraOptions"
        Me.OptionsGroup.Size = New System.Drawing.Size(273, 50)
        Me.OptionsGroup.TabIndex = 33
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Target snapping options :"
        '
        'VertexEdgeOption
        '
        Me.VertexEdgeOption.AutoSize = True
        Me.VertexEdgeOption.Checked = True
        Me.VertexEdgeOption.Font = New System.Drawing.Font(App.ResourceLoader.ane(139952), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VertexEdgeOption.Location = New System.Drawing.Point(156, 20)
        Me.VertexEdgeOption.Name = "opVE"
        Me.VertexEdgeOption.Size = New System.Drawing.Size(117, 17)
        Me.VertexEdgeOption.TabIndex = 2
        Me.VertexEdgeOption.TabStop = True
        Me.VertexEdgeOption.Text = "SNAP_VERTEX_EDGE"
        Me.VertexEdgeOption.UseVisualStyleBackColor = True
        '
        'EndpointOneOption
        '
        Me.EndpointOneOption.AutoSize = True
        Me.EndpointOneOption.Font = New System.Drawing.Font(App.ResourceLoader.ane(139952), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EndpointOneOption.Location = New System.Drawing.Point(67, 20)
        Me.EndpointOneOption.Name = "opE1"
        Me.EndpointOneOption.Size = New System.Drawing.Size(89, 17)
        Me.EndpointOneOption.TabIndex = 1
        Me.EndpointOneOption.TabStop = True
        Me.EndpointOneOption.Text = "SNAP_EDGE"
        Me.EndpointOneOption.UseVisualStyleBackColor = True
        '
        'VertexOneOption
        '
        Me.VertexOneOption.AutoSize = True
        Me.VertexOneOption.Font = New System.Drawing.Font(App.ResourceLoader.ane(139952), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VertexOneOption.Location = New System.Drawing.Point(6, 20)
        Me.VertexOneOption.Name = "opV1"
        Me.VertexOneOption.Size = New System.Drawing.Size(63, 17)
        Me.VertexOneOption.TabIndex = 0
        Me.VertexOneOption.TabStop = True
        Me.VertexOneOption.Text = "SNAP_V"
        Me.VertexOneOption.UseVisualStyleBackColor = True
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(208, 48)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 32
        Me.UnitsLabel.Text = "units."
        '
        'ToleranceBox
        '
        Me.ToleranceBox.BackColor = System.Drawing.SystemColors.Window
        Me.ToleranceBox.Location = New System.Drawing.Point(18, 45)
        Me.ToleranceBox.Name = "txtTolerance"
        Me.ToleranceBox.Size = New System.Drawing.Size(184, 20)
        Me.ToleranceBox.TabIndex = 25
        '
        'Step3Label
        '
        Me.Step3Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step3Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step3Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step3Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step3Label.Location = New System.Drawing.Point(15, 25)
        Me.Step3Label.Name = "labS3"
        Me.Step3Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step3Label.Size = New System.Drawing.Size(217, 17)
        Me.Step3Label.TabIndex = 22
        Me.Step3Label.Text = "Enter Snap Distance (tolerance):"
        '
        'SnapZCheckBox
        '
        Me.SnapZCheckBox.AutoSize = True
        Me.SnapZCheckBox.Location = New System.Drawing.Point(18, 152)
        Me.SnapZCheckBox.Name = "chkSnapZ"
        Me.SnapZCheckBox.Size = New System.Drawing.Size(226, 17)
        Me.SnapZCheckBox.TabIndex = 34
        Me.SnapZCheckBox.Text = "Also snap the Z values between layers."
        Me.SnapZCheckBox.UseVisualStyleBackColor = True
        '
        'SnapPointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SnapPointsWizard"
        Me.Text = "Snap Points Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerList As System.Windows.Forms.ComboBox
    Public WithEvents Step2Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Friend WithEvents ToleranceBox As System.Windows.Forms.TextBox
    Public WithEvents Step3Label As System.Windows.Forms.Label
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents SecondLayerList As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents VertexEdgeOption As System.Windows.Forms.RadioButton
    Friend WithEvents EndpointOneOption As System.Windows.Forms.RadioButton
    Friend WithEvents VertexOneOption As System.Windows.Forms.RadioButton
    Friend WithEvents SnapZCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
