Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointsToPointsZMWizard
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointsToPointsZMWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.MainPage = New NorlaTro.WizardPage
        Me.MeasureComboBox = New System.Windows.Forms.ComboBox
        Me.MeasureLabel = New System.Windows.Forms.Label
        Me.MeasureCheckBox = New System.Windows.Forms.CheckBox
        Me.ElevationComboBox = New System.Windows.Forms.ComboBox
        Me.ElevationLabel = New System.Windows.Forms.Label
        Me.ElevationCheckBox = New System.Windows.Forms.CheckBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.ResultPromptLabel = New System.Windows.Forms.Label
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.MainPage)
        Me.MainWizard.HelpTitle = App.ResourceLoader.GetString(215342)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = App.ResourceLoader.GetString(202133)
        Me.MainWizard.Pages.Add(Me.MainPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'MainPage
        '
        Me.MainPage.BackEnabled = True
        Me.MainPage.Controls.Add(Me.MeasureComboBox)
        Me.MainPage.Controls.Add(Me.MeasureLabel)
        Me.MainPage.Controls.Add(Me.MeasureCheckBox)
        Me.MainPage.Controls.Add(Me.ElevationComboBox)
        Me.MainPage.Controls.Add(Me.ElevationLabel)
        Me.MainPage.Controls.Add(Me.ElevationCheckBox)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.cmbLay)
        Me.MainPage.Controls.Add(Me.ResultPromptLabel)
        Me.MainPage.Controls.Add(Me.LayerPromptLabel)
        Me.MainPage.FinishEnabled = False
        Me.MainPage.HelpText = App.ResourceLoader.GetString(211843)
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = App.ResourceLoader.GetString(202320)
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'MeasureComboBox
        '
        Me.MeasureComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.MeasureComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.MeasureComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MeasureComboBox.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasureComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MeasureComboBox.Location = New System.Drawing.Point(135, 172)
        Me.MeasureComboBox.Name = App.ResourceLoader.GetString(215383)
        Me.MeasureComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MeasureComboBox.Size = New System.Drawing.Size(134, 22)
        Me.MeasureComboBox.TabIndex = 36
        Me.MeasureComboBox.Visible = False
        '
        'MeasureLabel
        '
        Me.MeasureLabel.BackColor = System.Drawing.SystemColors.Control
        Me.MeasureLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MeasureLabel.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasureLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MeasureLabel.Location = New System.Drawing.Point(57, 176)
        Me.MeasureLabel.Name = App.ResourceLoader.GetString(215392)
        Me.MeasureLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MeasureLabel.Size = New System.Drawing.Size(72, 15)
        Me.MeasureLabel.TabIndex = 35
        Me.MeasureLabel.Text = App.ResourceLoader.GetString(215401)
        Me.MeasureLabel.Visible = False
        '
        'MeasureCheckBox
        '
        Me.MeasureCheckBox.AutoSize = True
        Me.MeasureCheckBox.Location = New System.Drawing.Point(18, 175)
        Me.MeasureCheckBox.Name = App.ResourceLoader.GetString(212960)
        Me.MeasureCheckBox.Size = New System.Drawing.Size(35, 17)
        Me.MeasureCheckBox.TabIndex = 34
        Me.MeasureCheckBox.Text = App.ResourceLoader.GetString(55210)
        Me.MeasureCheckBox.UseVisualStyleBackColor = True
        Me.MeasureCheckBox.Visible = False
        '
        'ElevationComboBox
        '
        Me.ElevationComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.ElevationComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ElevationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ElevationComboBox.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElevationComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ElevationComboBox.Location = New System.Drawing.Point(135, 134)
        Me.ElevationComboBox.Name = App.ResourceLoader.GetString(215430)
        Me.ElevationComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ElevationComboBox.Size = New System.Drawing.Size(134, 22)
        Me.ElevationComboBox.TabIndex = 33
        Me.ElevationComboBox.Visible = False
        '
        'ElevationLabel
        '
        Me.ElevationLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ElevationLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ElevationLabel.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElevationLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ElevationLabel.Location = New System.Drawing.Point(57, 138)
        Me.ElevationLabel.Name = App.ResourceLoader.GetString(215439)
        Me.ElevationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ElevationLabel.Size = New System.Drawing.Size(72, 15)
        Me.ElevationLabel.TabIndex = 32
        Me.ElevationLabel.Text = App.ResourceLoader.GetString(215448)
        Me.ElevationLabel.Visible = False
        '
        'ElevationCheckBox
        '
        Me.ElevationCheckBox.AutoSize = True
        Me.ElevationCheckBox.Location = New System.Drawing.Point(18, 137)
        Me.ElevationCheckBox.Name = App.ResourceLoader.GetString(212969)
        Me.ElevationCheckBox.Size = New System.Drawing.Size(33, 17)
        Me.ElevationCheckBox.TabIndex = 31
        Me.ElevationCheckBox.Text = App.ResourceLoader.GetString(55207)
        Me.ElevationCheckBox.UseVisualStyleBackColor = True
        Me.ElevationCheckBox.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.GetString(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 92)
        Me.cmdResultShape.Name = App.ResourceLoader.GetString(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 92)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = App.ResourceLoader.GetString(137257)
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
        Me.cmbLay.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 36)
        Me.cmbLay.Name = App.ResourceLoader.GetString(202699)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'ResultPromptLabel
        '
        Me.ResultPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultPromptLabel.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultPromptLabel.Location = New System.Drawing.Point(15, 72)
        Me.ResultPromptLabel.Name = App.ResourceLoader.GetString(202639)
        Me.ResultPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultPromptLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultPromptLabel.TabIndex = 16
        Me.ResultPromptLabel.Text = App.ResourceLoader.GetString(204739)
        Me.ResultPromptLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 16)
        Me.LayerPromptLabel.Name = App.ResourceLoader.GetString(202712)
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = App.ResourceLoader.GetString(205854)
        '
        'PointsToPointsZMWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = App.ResourceLoader.GetString(215477)
        Me.Text = App.ResourceLoader.GetString(215522)
        Me.MainWizard.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents ResultPromptLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Public WithEvents MeasureComboBox As System.Windows.Forms.ComboBox
    Public WithEvents MeasureLabel As System.Windows.Forms.Label
    Friend WithEvents MeasureCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents ElevationComboBox As System.Windows.Forms.ComboBox
    Public WithEvents ElevationLabel As System.Windows.Forms.Label
    Friend WithEvents ElevationCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
