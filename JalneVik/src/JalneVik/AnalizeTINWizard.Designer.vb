Namespace JalneVik
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AnalizeTINWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnalizeTINWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.ResultPromptLabel = New System.Windows.Forms.Label
        Me.LayerPromptLabel = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.CriteriaGroupBox = New System.Windows.Forms.GroupBox
        Me.HillCheckBox = New System.Windows.Forms.CheckBox
        Me.AreaCheckBox = New System.Windows.Forms.CheckBox
        Me.AspectCheckBox = New System.Windows.Forms.CheckBox
        Me.SlopeCheckBox = New System.Windows.Forms.CheckBox
        Me.ElevationCheckBox = New System.Windows.Forms.CheckBox
        Me.HillGroupBox = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.AltitudeTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.AzimuthTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.CriteriaGroupBox.SuspendLayout()
        Me.HillGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = App.ResourceLoader.ane(311177)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = App.ResourceLoader.ane(202133)
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.LayerComboBox)
        Me.FirstPage.Controls.Add(Me.ResultPromptLabel)
        Me.FirstPage.Controls.Add(Me.LayerPromptLabel)
        Me.FirstPage.FinishEnabled = True
        Me.FirstPage.HelpText = App.ResourceLoader.ane(211486)
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = App.ResourceLoader.ane(202320)
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.ane(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
        Me.cmdResultShape.Name = App.ResourceLoader.ane(137228)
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
        Me.txtResult.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = App.ResourceLoader.ane(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = App.ResourceLoader.ane(202699)
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'ResultPromptLabel
        '
        Me.ResultPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultPromptLabel.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultPromptLabel.Location = New System.Drawing.Point(15, 105)
        Me.ResultPromptLabel.Name = App.ResourceLoader.ane(202639)
        Me.ResultPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultPromptLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultPromptLabel.TabIndex = 16
        Me.ResultPromptLabel.Text = App.ResourceLoader.ane(204739)
        Me.ResultPromptLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerPromptLabel.Name = App.ResourceLoader.ane(202712)
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(209, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = App.ResourceLoader.ane(311202)
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.CriteriaGroupBox)
        Me.SecondPage.Controls.Add(Me.HillGroupBox)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = App.ResourceLoader.ane(211486)
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = App.ResourceLoader.ane(202774)
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'CriteriaGroupBox
        '
        Me.CriteriaGroupBox.Controls.Add(Me.HillCheckBox)
        Me.CriteriaGroupBox.Controls.Add(Me.AreaCheckBox)
        Me.CriteriaGroupBox.Controls.Add(Me.AspectCheckBox)
        Me.CriteriaGroupBox.Controls.Add(Me.SlopeCheckBox)
        Me.CriteriaGroupBox.Controls.Add(Me.ElevationCheckBox)
        Me.CriteriaGroupBox.Location = New System.Drawing.Point(6, 16)
        Me.CriteriaGroupBox.Name = App.ResourceLoader.ane(134238)
        Me.CriteriaGroupBox.Size = New System.Drawing.Size(273, 81)
        Me.CriteriaGroupBox.TabIndex = 33
        Me.CriteriaGroupBox.TabStop = False
        Me.CriteriaGroupBox.Text = App.ResourceLoader.ane(311257)
        '
        'HillCheckBox
        '
        Me.HillCheckBox.AutoSize = True
        Me.HillCheckBox.Location = New System.Drawing.Point(15, 58)
        Me.HillCheckBox.Name = App.ResourceLoader.ane(311308)
        Me.HillCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.HillCheckBox.TabIndex = 4
        Me.HillCheckBox.Text = App.ResourceLoader.ane(311323)
        Me.HillCheckBox.UseVisualStyleBackColor = True
        '
        'AreaCheckBox
        '
        Me.AreaCheckBox.AutoSize = True
        Me.AreaCheckBox.Location = New System.Drawing.Point(119, 58)
        Me.AreaCheckBox.Name = App.ResourceLoader.ane(311342)
        Me.AreaCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.AreaCheckBox.TabIndex = 3
        Me.AreaCheckBox.Text = App.ResourceLoader.ane(311357)
        Me.AreaCheckBox.UseVisualStyleBackColor = True
        '
        'AspectCheckBox
        '
        Me.AspectCheckBox.AutoSize = True
        Me.AspectCheckBox.Location = New System.Drawing.Point(202, 29)
        Me.AspectCheckBox.Name = App.ResourceLoader.ane(311382)
        Me.AspectCheckBox.Size = New System.Drawing.Size(59, 17)
        Me.AspectCheckBox.TabIndex = 2
        Me.AspectCheckBox.Text = App.ResourceLoader.ane(311401)
        Me.AspectCheckBox.UseVisualStyleBackColor = True
        '
        'SlopeCheckBox
        '
        Me.SlopeCheckBox.AutoSize = True
        Me.SlopeCheckBox.Location = New System.Drawing.Point(119, 29)
        Me.SlopeCheckBox.Name = App.ResourceLoader.ane(311414)
        Me.SlopeCheckBox.Size = New System.Drawing.Size(53, 17)
        Me.SlopeCheckBox.TabIndex = 1
        Me.SlopeCheckBox.Text = App.ResourceLoader.ane(86295)
        Me.SlopeCheckBox.UseVisualStyleBackColor = True
        '
        'ElevationCheckBox
        '
        Me.ElevationCheckBox.AutoSize = True
        Me.ElevationCheckBox.Location = New System.Drawing.Point(15, 29)
        Me.ElevationCheckBox.Name = App.ResourceLoader.ane(311431)
        Me.ElevationCheckBox.Size = New System.Drawing.Size(100, 17)
        Me.ElevationCheckBox.TabIndex = 0
        Me.ElevationCheckBox.Text = App.ResourceLoader.ane(311456)
        Me.ElevationCheckBox.UseVisualStyleBackColor = True
        '
        'HillGroupBox
        '
        Me.HillGroupBox.Controls.Add(Me.Label4)
        Me.HillGroupBox.Controls.Add(Me.Label2)
        Me.HillGroupBox.Controls.Add(Me.AltitudeTextBox)
        Me.HillGroupBox.Controls.Add(Me.Label1)
        Me.HillGroupBox.Controls.Add(Me.AzimuthTextBox)
        Me.HillGroupBox.Controls.Add(Me.Label3)
        Me.HillGroupBox.Location = New System.Drawing.Point(6, 103)
        Me.HillGroupBox.Name = App.ResourceLoader.ane(311485)
        Me.HillGroupBox.Size = New System.Drawing.Size(273, 91)
        Me.HillGroupBox.TabIndex = 32
        Me.HillGroupBox.TabStop = False
        Me.HillGroupBox.Text = App.ResourceLoader.ane(311500)
        Me.HillGroupBox.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(208, 61)
        Me.Label4.Name = App.ResourceLoader.ane(134423)
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(53, 20)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = App.ResourceLoader.ane(135601)
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(208, 22)
        Me.Label2.Name = App.ResourceLoader.ane(136238)
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(53, 20)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = App.ResourceLoader.ane(135601)
        '
        'AltitudeTextBox
        '
        Me.AltitudeTextBox.AcceptsReturn = True
        Me.AltitudeTextBox.Location = New System.Drawing.Point(119, 61)
        Me.AltitudeTextBox.Name = App.ResourceLoader.ane(311569)
        Me.AltitudeTextBox.Size = New System.Drawing.Size(83, 20)
        Me.AltitudeTextBox.TabIndex = 36
        Me.AltitudeTextBox.Text = App.ResourceLoader.ane(311592)
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 61)
        Me.Label1.Name = App.ResourceLoader.ane(136266)
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(101, 20)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = App.ResourceLoader.ane(311597)
        '
        'AzimuthTextBox
        '
        Me.AzimuthTextBox.Location = New System.Drawing.Point(119, 22)
        Me.AzimuthTextBox.Name = App.ResourceLoader.ane(311638)
        Me.AzimuthTextBox.Size = New System.Drawing.Size(83, 20)
        Me.AzimuthTextBox.TabIndex = 33
        Me.AzimuthTextBox.Text = App.ResourceLoader.ane(311659)
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font(App.ResourceLoader.ane(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = App.ResourceLoader.ane(136190)
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(101, 20)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = App.ResourceLoader.ane(311666)
        '
        'AnalizeTINWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = App.ResourceLoader.ane(311707)
        Me.Text = App.ResourceLoader.ane(311740)
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.CriteriaGroupBox.ResumeLayout(False)
        Me.CriteriaGroupBox.PerformLayout()
        Me.HillGroupBox.ResumeLayout(False)
        Me.HillGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents ResultPromptLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Friend WithEvents HillGroupBox As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AltitudeTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AzimuthTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CriteriaGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HillCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AreaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AspectCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SlopeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ElevationCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
