Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocatePolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LocatePolygonsWizard))
        Me.PageWizard = New NorlaTro.Wizard()
        Me.SelectLayerPage = New NorlaTro.WizardPage()
        Me.cmbIdField = New System.Windows.Forms.ComboBox()
        Me.StepTwoLabel = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.FirstLayerComboBox = New System.Windows.Forms.ComboBox()
        Me.StepOneLabel = New System.Windows.Forms.Label()
        Me.StepZeroLabel = New System.Windows.Forms.Label()
        Me.OptionsPage = New NorlaTro.WizardPage()
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ThirdOptionRadio = New System.Windows.Forms.RadioButton()
        Me.SecondOptionRadio = New System.Windows.Forms.RadioButton()
        Me.FirstOptionRadio = New System.Windows.Forms.RadioButton()
        Me.SecondLayerComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PageWizard.SuspendLayout()
        Me.SelectLayerPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.OptionsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'PageWizard
        '
        Me.PageWizard.Controls.Add(Me.SelectLayerPage)
        Me.PageWizard.Controls.Add(Me.OptionsPage)
        Me.PageWizard.HelpTitle = App.ResourceLoader.GetString(252560)
        Me.PageWizard.Location = New System.Drawing.Point(12, 12)
        Me.PageWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.PageWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.PageWizard.Name = App.ResourceLoader.GetString(202133)
        PageWizard.Pages.Add(SelectLayerPage)
        PageWizard.Pages.Add(OptionsPage)
        Me.PageWizard.Size = New System.Drawing.Size(460, 290)
        Me.PageWizard.StartItemIndex = 0
        Me.PageWizard.TabIndex = 0
        '
        'SelectLayerPage
        '
        Me.SelectLayerPage.BackEnabled = True
        Me.SelectLayerPage.Controls.Add(Me.cmbIdField)
        Me.SelectLayerPage.Controls.Add(Me.StepTwoLabel)
        Me.SelectLayerPage.Controls.Add(Me.cmdResultShape)
        Me.SelectLayerPage.Controls.Add(Me.txtResult)
        Me.SelectLayerPage.Controls.Add(Me.FirstLayerComboBox)
        Me.SelectLayerPage.Controls.Add(Me.StepOneLabel)
        Me.SelectLayerPage.Controls.Add(Me.StepZeroLabel)
        Me.SelectLayerPage.FinishEnabled = False
        Me.SelectLayerPage.HelpText = App.ResourceLoader.GetString(22599)
        Me.SelectLayerPage.Location = New System.Drawing.Point(0, 50)
        Me.SelectLayerPage.Name = App.ResourceLoader.GetString(202320)
        Me.SelectLayerPage.NextEnabled = False
        Me.SelectLayerPage.Size = New System.Drawing.Size(285, 200)
        Me.SelectLayerPage.TabIndex = 21
        Me.SelectLayerPage.TabStop = False
        '
        'cmbIdField
        '
        Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbIdField.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIdField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbIdField.Location = New System.Drawing.Point(15, 104)
        Me.cmbIdField.Name = App.ResourceLoader.GetString(248971)
        Me.cmbIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbIdField.Size = New System.Drawing.Size(254, 22)
        Me.cmbIdField.TabIndex = 23
        Me.cmbIdField.Visible = False
        '
        'StepTwoLabel
        '
        Me.StepTwoLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StepTwoLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StepTwoLabel.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepTwoLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StepTwoLabel.Location = New System.Drawing.Point(6, 83)
        Me.StepTwoLabel.Name = App.ResourceLoader.GetString(202910)
        Me.StepTwoLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepTwoLabel.Size = New System.Drawing.Size(159, 18)
        Me.StepTwoLabel.TabIndex = 22
        Me.StepTwoLabel.Text = App.ResourceLoader.GetString(248992)
        Me.StepTwoLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.GetString(137187)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 163)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 164)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = App.ResourceLoader.GetString(137257)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'FirstLayerComboBox
        '
        Me.FirstLayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.FirstLayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.FirstLayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FirstLayerComboBox.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstLayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FirstLayerComboBox.Location = New System.Drawing.Point(15, 41)
        Me.FirstLayerComboBox.Name = App.ResourceLoader.GetString(202699)
        Me.FirstLayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FirstLayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.FirstLayerComboBox.TabIndex = 17
        '
        'StepOneLabel
        '
        Me.StepOneLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StepOneLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StepOneLabel.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepOneLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StepOneLabel.Location = New System.Drawing.Point(6, 143)
        Me.StepOneLabel.Name = App.ResourceLoader.GetString(202639)
        Me.StepOneLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepOneLabel.Size = New System.Drawing.Size(266, 17)
        Me.StepOneLabel.TabIndex = 16
        Me.StepOneLabel.Text = App.ResourceLoader.GetString(253757)
        Me.StepOneLabel.Visible = False
        '
        'StepZeroLabel
        '
        Me.StepZeroLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StepZeroLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StepZeroLabel.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepZeroLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StepZeroLabel.Location = New System.Drawing.Point(6, 21)
        Me.StepZeroLabel.Name = App.ResourceLoader.GetString(202712)
        Me.StepZeroLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepZeroLabel.Size = New System.Drawing.Size(221, 17)
        Me.StepZeroLabel.TabIndex = 15
        Me.StepZeroLabel.Text = App.ResourceLoader.GetString(253818)
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.OptionsGroupBox)
        Me.OptionsPage.Controls.Add(Me.SecondLayerComboBox)
        Me.OptionsPage.Controls.Add(Me.Label1)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = App.ResourceLoader.GetString(22599)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = App.ResourceLoader.GetString(202774)
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Controls.Add(Me.ThirdOptionRadio)
        Me.OptionsGroupBox.Controls.Add(Me.SecondOptionRadio)
        Me.OptionsGroupBox.Controls.Add(Me.FirstOptionRadio)
        Me.OptionsGroupBox.Location = New System.Drawing.Point(10, 92)
        Me.OptionsGroupBox.Name = App.ResourceLoader.GetString(249059)
        Me.OptionsGroupBox.Size = New System.Drawing.Size(263, 85)
        Me.OptionsGroupBox.TabIndex = 34
        Me.OptionsGroupBox.TabStop = False
        Me.OptionsGroupBox.Text = App.ResourceLoader.GetString(252764)
        '
        'ThirdOptionRadio
        '
        Me.ThirdOptionRadio.AutoSize = True
        Me.ThirdOptionRadio.Location = New System.Drawing.Point(37, 62)
        Me.ThirdOptionRadio.Name = App.ResourceLoader.GetString(212277)
        Me.ThirdOptionRadio.Size = New System.Drawing.Size(78, 17)
        Me.ThirdOptionRadio.TabIndex = 27
        Me.ThirdOptionRadio.Text = App.ResourceLoader.GetString(252823)
        Me.ThirdOptionRadio.UseVisualStyleBackColor = True
        '
        'SecondOptionRadio
        '
        Me.SecondOptionRadio.AutoSize = True
        Me.SecondOptionRadio.Location = New System.Drawing.Point(37, 42)
        Me.SecondOptionRadio.Name = App.ResourceLoader.GetString(212299)
        Me.SecondOptionRadio.Size = New System.Drawing.Size(105, 17)
        Me.SecondOptionRadio.TabIndex = 26
        Me.SecondOptionRadio.Text = App.ResourceLoader.GetString(252844)
        Me.SecondOptionRadio.UseVisualStyleBackColor = True
        '
        'FirstOptionRadio
        '
        Me.FirstOptionRadio.AutoSize = True
        Me.FirstOptionRadio.Checked = True
        Me.FirstOptionRadio.Location = New System.Drawing.Point(37, 19)
        Me.FirstOptionRadio.Name = App.ResourceLoader.GetString(249210)
        Me.FirstOptionRadio.Size = New System.Drawing.Size(82, 17)
        Me.FirstOptionRadio.TabIndex = 25
        Me.FirstOptionRadio.TabStop = True
        Me.FirstOptionRadio.Text = App.ResourceLoader.GetString(252877)
        Me.FirstOptionRadio.UseVisualStyleBackColor = True
        '
        'SecondLayerComboBox
        '
        Me.SecondLayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.SecondLayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondLayerComboBox.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecondLayerComboBox.Location = New System.Drawing.Point(10, 45)
        Me.SecondLayerComboBox.Name = App.ResourceLoader.GetString(202624)
        Me.SecondLayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLayerComboBox.Size = New System.Drawing.Size(263, 22)
        Me.SecondLayerComboBox.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(7, 25)
        Me.Label1.Name = App.ResourceLoader.GetString(136266)
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(135, 17)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = App.ResourceLoader.GetString(254516)
        '
        'LocatePolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.PageWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = App.ResourceLoader.GetString(254563)
        Me.Text = App.ResourceLoader.GetString(252941)
        Me.PageWizard.ResumeLayout(False)
        Me.SelectLayerPage.ResumeLayout(False)
        Me.SelectLayerPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PageWizard As NorlaTro.Wizard
    Friend WithEvents SelectLayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents FirstLayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents StepOneLabel As System.Windows.Forms.Label
    Public WithEvents StepZeroLabel As System.Windows.Forms.Label
    Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
    Public WithEvents StepTwoLabel As System.Windows.Forms.Label
    Public WithEvents SecondLayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SecondOptionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FirstOptionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ThirdOptionRadio As System.Windows.Forms.RadioButton
End Class
End Namespace
