Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MergeLayersWizard
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overloads Overrides Sub Dispose(disposing As Boolean)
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

  Friend WithEvents MainWizard As NorlaTro.Wizard
  Friend WithEvents SelectLayerPage As NorlaTro.WizardPage
  Public WithEvents SelectLayerLabel As System.Windows.Forms.Label
  Friend WithEvents ResultPage As NorlaTro.WizardPage
  Friend WithEvents FeatureList As System.Windows.Forms.ListBox
  Public WithEvents Label1 As System.Windows.Forms.Label
  Public WithEvents ResultLabel As System.Windows.Forms.Label
  Public WithEvents cmdResultShape As System.Windows.Forms.Button
  Public WithEvents txtResult As System.Windows.Forms.TextBox
  Public WithEvents cmbLay As System.Windows.Forms.ComboBox

  <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MergeLayersWizard))
    Me.MainWizard = New NorlaTro.Wizard
    Me.SelectLayerPage = New NorlaTro.WizardPage
    Me.cmbLay = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.FeatureList = New System.Windows.Forms.ListBox
    Me.SelectLayerLabel = New System.Windows.Forms.Label
    Me.ResultPage = New NorlaTro.WizardPage
    Me.ResultLabel = New System.Windows.Forms.Label
    Me.cmdResultShape = New System.Windows.Forms.Button
    Me.txtResult = New System.Windows.Forms.TextBox
    Me.MainWizard.SuspendLayout()
    Me.SelectLayerPage.SuspendLayout()
    Me.ResultPage.SuspendLayout()
    Me.SuspendLayout()
    '
    'MainWizard
    '
    Me.MainWizard.Controls.Add(Me.SelectLayerPage)
    Me.MainWizard.Controls.Add(Me.ResultPage)
    Me.MainWizard.HelpTitle = ResourceLoader.getString(141918)
    Me.MainWizard.Location = New System.Drawing.Point(12, 12)
    Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
    Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
    Me.MainWizard.Name = ResourceLoader.getString(202133)
    Me.MainWizard.Pages.Add(Me.SelectLayerPage)
    Me.MainWizard.Pages.Add(Me.ResultPage)
    Me.MainWizard.Size = New System.Drawing.Size(460, 290)
    Me.MainWizard.StartItemIndex = 0
    Me.MainWizard.TabIndex = 0
    '
    'SelectLayerPage
    '
    Me.SelectLayerPage.BackEnabled = True
    Me.SelectLayerPage.Controls.Add(Me.cmbLay)
    Me.SelectLayerPage.Controls.Add(Me.Label1)
    Me.SelectLayerPage.Controls.Add(Me.FeatureList)
    Me.SelectLayerPage.Controls.Add(Me.SelectLayerLabel)
    Me.SelectLayerPage.FinishEnabled = False
    Me.SelectLayerPage.HelpText = ResourceLoader.getString(226171)
    Me.SelectLayerPage.Location = New System.Drawing.Point(0, 50)
    Me.SelectLayerPage.Name = ResourceLoader.getString(202320)
    Me.SelectLayerPage.NextEnabled = False
    Me.SelectLayerPage.Size = New System.Drawing.Size(285, 200)
    Me.SelectLayerPage.TabIndex = 21
    Me.SelectLayerPage.TabStop = False
    '
    'cmbLay
    '
    Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
    Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbLay.Font = New System.Drawing.Font(ResourceLoader.getString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbLay.Location = New System.Drawing.Point(15, 36)
    Me.cmbLay.Name = ResourceLoader.getString(202699)
    Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbLay.Size = New System.Drawing.Size(251, 22)
    Me.cmbLay.TabIndex = 23
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.Font = New System.Drawing.Font(ResourceLoader.getString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(12, 16)
    Me.Label1.Name = ResourceLoader.getString(136266)
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(177, 17)
    Me.Label1.TabIndex = 22
    Me.Label1.Text = ResourceLoader.getString(230282)
    '
    'FeatureList
    '
    Me.FeatureList.FormattingEnabled = True
    Me.FeatureList.Location = New System.Drawing.Point(15, 86)
    Me.FeatureList.Name = ResourceLoader.getString(214474)
    Me.FeatureList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
    Me.FeatureList.Size = New System.Drawing.Size(220, 108)
    Me.FeatureList.TabIndex = 21
    '
    'SelectLayerLabel
    '
    Me.SelectLayerLabel.BackColor = System.Drawing.SystemColors.Control
    Me.SelectLayerLabel.Cursor = System.Windows.Forms.Cursors.Default
    Me.SelectLayerLabel.Font = New System.Drawing.Font(ResourceLoader.getString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.SelectLayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.SelectLayerLabel.Location = New System.Drawing.Point(12, 66)
    Me.SelectLayerLabel.Name = ResourceLoader.getString(202712)
    Me.SelectLayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.SelectLayerLabel.Size = New System.Drawing.Size(254, 17)
    Me.SelectLayerLabel.TabIndex = 15
    Me.SelectLayerLabel.Text = ResourceLoader.getString(230339)
    '
    'ResultPage
    '
    Me.ResultPage.BackEnabled = True
    Me.ResultPage.Controls.Add(Me.ResultLabel)
    Me.ResultPage.Controls.Add(Me.cmdResultShape)
    Me.ResultPage.Controls.Add(Me.txtResult)
    Me.ResultPage.FinishEnabled = False
    Me.ResultPage.HelpText = ResourceLoader.getString(226559)
    Me.ResultPage.Location = New System.Drawing.Point(0, 50)
    Me.ResultPage.Name = ResourceLoader.getString(202774)
    Me.ResultPage.NextEnabled = False
    Me.ResultPage.Size = New System.Drawing.Size(285, 200)
    Me.ResultPage.TabIndex = 22
    Me.ResultPage.TabStop = False
    '
    'ResultLabel
    '
    Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
    Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
    Me.ResultLabel.Font = New System.Drawing.Font(ResourceLoader.getString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.ResultLabel.Location = New System.Drawing.Point(12, 27)
    Me.ResultLabel.Name = ResourceLoader.getString(202639)
    Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
    Me.ResultLabel.TabIndex = 43
    Me.ResultLabel.Text = ResourceLoader.getString(204739)
    '
    'cmdResultShape
    '
    Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
    Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdResultShape.Font = New System.Drawing.Font(ResourceLoader.getString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdResultShape.Image = CType(resources.GetObject(ResourceLoader.getString(137187)), System.Drawing.Image)
    Me.cmdResultShape.Location = New System.Drawing.Point(241, 57)
    Me.cmdResultShape.Name = ResourceLoader.getString(137228)
    Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
    Me.cmdResultShape.TabIndex = 42
    Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdResultShape.UseVisualStyleBackColor = False
    '
    'txtResult
    '
    Me.txtResult.AcceptsReturn = True
    Me.txtResult.BackColor = System.Drawing.SystemColors.Window
    Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtResult.Enabled = False
    Me.txtResult.Font = New System.Drawing.Font(ResourceLoader.getString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtResult.Location = New System.Drawing.Point(15, 58)
    Me.txtResult.MaxLength = 0
    Me.txtResult.Name = ResourceLoader.getString(137257)
    Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtResult.Size = New System.Drawing.Size(220, 20)
    Me.txtResult.TabIndex = 41
    '
    'MergeLayersWizard
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(484, 308)
    Me.Controls.Add(Me.MainWizard)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = True
    Me.Name = ResourceLoader.getString(230390)
    Me.Text = ResourceLoader.getString(230425)
    Me.MainWizard.ResumeLayout(False)
    Me.SelectLayerPage.ResumeLayout(False)
    Me.ResultPage.ResumeLayout(False)
    Me.ResultPage.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
End Class
End Namespace
