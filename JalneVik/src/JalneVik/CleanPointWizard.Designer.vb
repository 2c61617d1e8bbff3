Namespace JalneVik
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class CleanPointWizard
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanPointWizard))
            Me.MainWizard = New NorlaTro.Wizard
            Me.FirstPage = New NorlaTro.WizardPage
            Me.cmdResultShape = New System.Windows.Forms.Button
            Me.txtResult = New System.Windows.Forms.TextBox
            Me.LayerComboBox = New System.Windows.Forms.ComboBox
            Me.Status1Label = New System.Windows.Forms.Label
            Me.Status0Label = New System.Windows.Forms.Label
            Me.SecondPage = New NorlaTro.WizardPage
            Me.cmdOverlapShape = New System.Windows.Forms.Button
            Me.OverlapsTextBox = New System.Windows.Forms.TextBox
            Me.labOverlaps = New System.Windows.Forms.Label
            Me.OverlapsCheckBox = New System.Windows.Forms.CheckBox
            Me.Label3 = New System.Windows.Forms.Label
            Me.MainWizard.SuspendLayout()
            Me.FirstPage.SuspendLayout()
            Me.SecondPage.SuspendLayout()
            Me.SuspendLayout()
            '
            'MainWizard
            '
            Me.MainWizard.Controls.Add(Me.FirstPage)
            Me.MainWizard.Controls.Add(Me.SecondPage)
            Me.MainWizard.HelpTitle = App.ResourceLoader.GetString(140504)
            Me.MainWizard.Location = New System.Drawing.Point(12, 12)
            Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
            Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
            Me.MainWizard.Name = App.ResourceLoader.GetString(202133)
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
            Me.FirstPage.Controls.Add(Me.Status1Label)
            Me.FirstPage.Controls.Add(Me.Status0Label)
            Me.FirstPage.FinishEnabled = False
            Me.FirstPage.HelpText = App.ResourceLoader.GetString(51062)
            Me.FirstPage.Location = New System.Drawing.Point(0, 50)
            Me.FirstPage.Name = App.ResourceLoader.GetString(202320)
            Me.FirstPage.NextEnabled = False
            Me.FirstPage.Size = New System.Drawing.Size(285, 200)
            Me.FirstPage.TabIndex = 21
            Me.FirstPage.TabStop = False
            '
            'cmdResultShape
            '
            Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
            Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
            Me.cmdResultShape.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
            Me.cmdResultShape.Image = CType(resources.GetObject(App.ResourceLoader.GetString(137187)), System.Drawing.Image)
            Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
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
            Me.txtResult.Location = New System.Drawing.Point(15, 140)
            Me.txtResult.MaxLength = 0
            Me.txtResult.Name = App.ResourceLoader.GetString(137257)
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
            Me.LayerComboBox.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
            Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
            Me.LayerComboBox.Name = App.ResourceLoader.GetString(202699)
            Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
            Me.LayerComboBox.TabIndex = 17
            '
            'Status1Label
            '
            Me.Status1Label.BackColor = System.Drawing.SystemColors.Control
            Me.Status1Label.Cursor = System.Windows.Forms.Cursors.Default
            Me.Status1Label.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Status1Label.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Status1Label.Location = New System.Drawing.Point(15, 105)
            Me.Status1Label.Name = App.ResourceLoader.GetString(202639)
            Me.Status1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Status1Label.Size = New System.Drawing.Size(254, 17)
            Me.Status1Label.TabIndex = 16
            Me.Status1Label.Text = App.ResourceLoader.GetString(204739)
            Me.Status1Label.Visible = False
            '
            'Status0Label
            '
            Me.Status0Label.BackColor = System.Drawing.SystemColors.Control
            Me.Status0Label.Cursor = System.Windows.Forms.Cursors.Default
            Me.Status0Label.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Status0Label.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Status0Label.Location = New System.Drawing.Point(15, 25)
            Me.Status0Label.Name = App.ResourceLoader.GetString(202712)
            Me.Status0Label.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Status0Label.Size = New System.Drawing.Size(177, 17)
            Me.Status0Label.TabIndex = 15
            Me.Status0Label.Text = App.ResourceLoader.GetString(205854)
            '
            'SecondPage
            '
            Me.SecondPage.BackEnabled = True
            Me.SecondPage.Controls.Add(Me.cmdOverlapShape)
            Me.SecondPage.Controls.Add(Me.OverlapsTextBox)
            Me.SecondPage.Controls.Add(Me.labOverlaps)
            Me.SecondPage.Controls.Add(Me.OverlapsCheckBox)
            Me.SecondPage.Controls.Add(Me.Label3)
            Me.SecondPage.FinishEnabled = True
            Me.SecondPage.HelpText = App.ResourceLoader.GetString(51062)
            Me.SecondPage.Location = New System.Drawing.Point(0, 50)
            Me.SecondPage.Name = App.ResourceLoader.GetString(202774)
            Me.SecondPage.NextEnabled = False
            Me.SecondPage.Size = New System.Drawing.Size(285, 200)
            Me.SecondPage.TabIndex = 23
            Me.SecondPage.TabStop = False
            '
            'cmdOverlapShape
            '
            Me.cmdOverlapShape.BackColor = System.Drawing.SystemColors.Control
            Me.cmdOverlapShape.Cursor = System.Windows.Forms.Cursors.Default
            Me.cmdOverlapShape.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmdOverlapShape.ForeColor = System.Drawing.SystemColors.ControlText
            Me.cmdOverlapShape.Image = CType(resources.GetObject(App.ResourceLoader.GetString(263098)), System.Drawing.Image)
            Me.cmdOverlapShape.Location = New System.Drawing.Point(244, 140)
            Me.cmdOverlapShape.Name = App.ResourceLoader.GetString(263141)
            Me.cmdOverlapShape.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.cmdOverlapShape.Size = New System.Drawing.Size(25, 21)
            Me.cmdOverlapShape.TabIndex = 26
            Me.cmdOverlapShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
            Me.cmdOverlapShape.UseVisualStyleBackColor = False
            Me.cmdOverlapShape.Visible = False
            '
            'OverlapsTextBox
            '
            Me.OverlapsTextBox.BackColor = System.Drawing.SystemColors.Window
            Me.OverlapsTextBox.Enabled = False
            Me.OverlapsTextBox.Location = New System.Drawing.Point(18, 141)
            Me.OverlapsTextBox.Name = App.ResourceLoader.GetString(263172)
            Me.OverlapsTextBox.Size = New System.Drawing.Size(220, 20)
            Me.OverlapsTextBox.TabIndex = 25
            Me.OverlapsTextBox.Visible = False
            '
            'labOverlaps
            '
            Me.labOverlaps.BackColor = System.Drawing.SystemColors.Control
            Me.labOverlaps.Cursor = System.Windows.Forms.Cursors.Default
            Me.labOverlaps.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.labOverlaps.ForeColor = System.Drawing.SystemColors.ControlText
            Me.labOverlaps.Location = New System.Drawing.Point(15, 105)
            Me.labOverlaps.Name = App.ResourceLoader.GetString(263195)
            Me.labOverlaps.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.labOverlaps.Size = New System.Drawing.Size(217, 17)
            Me.labOverlaps.TabIndex = 24
            Me.labOverlaps.Text = App.ResourceLoader.GetString(263218)
            Me.labOverlaps.Visible = False
            '
            'OverlapsCheckBox
            '
            Me.OverlapsCheckBox.AutoSize = True
            Me.OverlapsCheckBox.Location = New System.Drawing.Point(40, 55)
            Me.OverlapsCheckBox.Name = App.ResourceLoader.GetString(263281)
            Me.OverlapsCheckBox.Size = New System.Drawing.Size(111, 17)
            Me.OverlapsCheckBox.TabIndex = 23
            Me.OverlapsCheckBox.Text = App.ResourceLoader.GetString(263304)
            Me.OverlapsCheckBox.UseVisualStyleBackColor = True
            '
            'Label3
            '
            Me.Label3.BackColor = System.Drawing.SystemColors.Control
            Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
            Me.Label3.Font = New System.Drawing.Font(App.ResourceLoader.GetString(133989), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label3.Location = New System.Drawing.Point(15, 25)
            Me.Label3.Name = App.ResourceLoader.GetString(136190)
            Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Label3.Size = New System.Drawing.Size(217, 17)
            Me.Label3.TabIndex = 22
            Me.Label3.Text = App.ResourceLoader.GetString(263343)
            '
            'CleanPointWizard
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(484, 308)
            Me.Controls.Add(Me.MainWizard)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.KeyPreview = True
            Me.Name = App.ResourceLoader.GetString(263404)
            Me.Text = App.ResourceLoader.GetString(263437)
            Me.MainWizard.ResumeLayout(False)
            Me.FirstPage.ResumeLayout(False)
            Me.FirstPage.PerformLayout()
            Me.SecondPage.ResumeLayout(False)
            Me.SecondPage.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents MainWizard As NorlaTro.Wizard
        Friend WithEvents FirstPage As NorlaTro.WizardPage
        Friend WithEvents SecondPage As NorlaTro.WizardPage
        Public WithEvents cmdResultShape As System.Windows.Forms.Button
        Public WithEvents txtResult As System.Windows.Forms.TextBox
        Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
        Public WithEvents Status1Label As System.Windows.Forms.Label
        Public WithEvents Status0Label As System.Windows.Forms.Label
        Public WithEvents cmdOverlapShape As System.Windows.Forms.Button
        Friend WithEvents OverlapsTextBox As System.Windows.Forms.TextBox
        Public WithEvents labOverlaps As System.Windows.Forms.Label
        Friend WithEvents OverlapsCheckBox As System.Windows.Forms.CheckBox
        Public WithEvents Label3 As System.Windows.Forms.Label
    End Class
End Namespace
