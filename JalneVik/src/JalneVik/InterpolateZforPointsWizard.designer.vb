Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InterpolateZforPointsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InterpolateZforPointsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.TargetLayerComboBox = New System.Windows.Forms.ComboBox
        Me.Step1Label = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.Step2Label = New System.Windows.Forms.Label
        Me.Step0Label = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.HelpTitle = "InterpolateZforPointsWizard ??"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.TargetLayerComboBox)
        Me.ResultPage.Controls.Add(Me.Step1Label)
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.LayerComboBox)
        Me.ResultPage.Controls.Add(Me.Step2Label)
        Me.ResultPage.Controls.Add(Me.Step0Label)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = "?????"
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "ResultPage"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'TargetLayerComboBox
        '
        Me.TargetLayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.TargetLayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetLayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetLayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TargetLayerComboBox.Location = New System.Drawing.Point(15, 100)
        Me.TargetLayerComboBox.Name = "TargetLayerComboBox"
        Me.TargetLayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetLayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.TargetLayerComboBox.TabIndex = 28
        Me.TargetLayerComboBox.Visible = False
        '
        'Step1Label
        '
        Me.Step1Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step1Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step1Label.Location = New System.Drawing.Point(12, 80)
        Me.Step1Label.Name = "Step1Label"
        Me.Step1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step1Label.Size = New System.Drawing.Size(257, 17)
        Me.Step1Label.TabIndex = 23
        Me.Step1Label.Text = "Choose Field for Z Value "
        Me.Step1Label.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 162)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 163)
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
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 36)
        Me.LayerComboBox.Name = "LayerComboBox"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'Step2Label
        '
        Me.Step2Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step2Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step2Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step2Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step2Label.Location = New System.Drawing.Point(15, 143)
        Me.Step2Label.Name = "Step2Label"
        Me.Step2Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step2Label.Size = New System.Drawing.Size(254, 17)
        Me.Step2Label.TabIndex = 16
        Me.Step2Label.Text = "Save Point Shapefile to:"
        Me.Step2Label.Visible = False
        '
        'Step0Label
        '
        Me.Step0Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step0Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step0Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step0Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step0Label.Location = New System.Drawing.Point(12, 16)
        Me.Step0Label.Name = "Step0Label"
        Me.Step0Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step0Label.Size = New System.Drawing.Size(220, 17)
        Me.Step0Label.TabIndex = 15
        Me.Step0Label.Text = "Choose Polygon Layers"
        '
        'InterpolateZforPointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "InterpolateZforPointsWizard"
        Me.Text = "Interpolate Z for Points"
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step2Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Public WithEvents TargetLayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
End Class
End Namespace
