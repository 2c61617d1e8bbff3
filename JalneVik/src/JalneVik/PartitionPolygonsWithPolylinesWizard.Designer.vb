Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PartitionPolygonsWithPolylinesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PartitionPolygonsWithPolylinesWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.MainPage = New NorlaTro.WizardPage
        Me.TargetLayerBox = New System.Windows.Forms.ComboBox
        Me.TargetLabel = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.SourceLayerBox = New System.Windows.Forms.ComboBox
        Me.ResultLabel = New System.Windows.Forms.Label
        Me.SourceLabel = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.MainPage)
        Me.MainWizard.HelpTitle = ""
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.MainPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'MainPage
        '
        Me.MainPage.BackEnabled = True
        Me.MainPage.Controls.Add(Me.TargetLayerBox)
        Me.MainPage.Controls.Add(Me.TargetLabel)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.SourceLayerBox)
        Me.MainPage.Controls.Add(Me.ResultLabel)
        Me.MainPage.Controls.Add(Me.SourceLabel)
        Me.MainPage.FinishEnabled = False
        Me.MainPage.HelpText = "WizardPage1"
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = "WizardPage1"
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'TargetLayerBox
        '
        Me.TargetLayerBox.BackColor = System.Drawing.SystemColors.Window
        Me.TargetLayerBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLayerBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetLayerBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetLayerBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TargetLayerBox.Location = New System.Drawing.Point(15, 100)
        Me.TargetLayerBox.Name = "cmbLay1"
        Me.TargetLayerBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetLayerBox.Size = New System.Drawing.Size(254, 22)
        Me.TargetLayerBox.TabIndex = 28
        Me.TargetLayerBox.Visible = False
        '
        'TargetLabel
        '
        Me.TargetLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TargetLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TargetLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TargetLabel.Location = New System.Drawing.Point(12, 80)
        Me.TargetLabel.Name = "labS1"
        Me.TargetLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TargetLabel.Size = New System.Drawing.Size(257, 17)
        Me.TargetLabel.TabIndex = 23
        Me.TargetLabel.Text = "Set the target polyline layer:"
        Me.TargetLabel.Visible = False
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
        'SourceLayerBox
        '
        Me.SourceLayerBox.BackColor = System.Drawing.SystemColors.Window
        Me.SourceLayerBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.SourceLayerBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceLayerBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceLayerBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SourceLayerBox.Location = New System.Drawing.Point(15, 36)
        Me.SourceLayerBox.Name = "cmbLay"
        Me.SourceLayerBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceLayerBox.Size = New System.Drawing.Size(254, 22)
        Me.SourceLayerBox.TabIndex = 17
        '
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 143)
        Me.ResultLabel.Name = "labS2"
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 16
        Me.ResultLabel.Text = "Select location of result:"
        Me.ResultLabel.Visible = False
        '
        'SourceLabel
        '
        Me.SourceLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SourceLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SourceLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SourceLabel.Location = New System.Drawing.Point(12, 16)
        Me.SourceLabel.Name = "labS0"
        Me.SourceLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SourceLabel.Size = New System.Drawing.Size(220, 17)
        Me.SourceLabel.TabIndex = 15
        Me.SourceLabel.Text = "Set the source polygon layer:"
        '
        'PartitionPolygonsWithPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PartitionPolygonsWithPolylinesWizard"
        Me.Text = "Partition Polygons with Polylines Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents SourceLayerBox As System.Windows.Forms.ComboBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
    Public WithEvents SourceLabel As System.Windows.Forms.Label
    Public WithEvents TargetLayerBox As System.Windows.Forms.ComboBox
    Public WithEvents TargetLabel As System.Windows.Forms.Label
End Class
End Namespace
