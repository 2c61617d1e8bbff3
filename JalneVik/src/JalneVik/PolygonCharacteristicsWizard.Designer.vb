Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolygonCharacteristicsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolygonCharacteristicsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.MainPage = New NorlaTro.WizardPage
        Me.DepthCheckBox = New System.Windows.Forms.CheckBox
        Me.OptionGroup = New System.Windows.Forms.GroupBox
        Me.NewOptionButton = New System.Windows.Forms.RadioButton
        Me.SameOptionButton = New System.Windows.Forms.RadioButton
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.FractionCheckBox = New System.Windows.Forms.CheckBox
        Me.MainWizard.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.OptionGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.MainPage)
        Me.MainWizard.HelpTitle = "Set Polygon Characteristics Wizard"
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
        Me.MainPage.Controls.Add(Me.FractionCheckBox)
        Me.MainPage.Controls.Add(Me.DepthCheckBox)
        Me.MainPage.Controls.Add(Me.OptionGroup)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.cmbLay)
        Me.MainPage.Controls.Add(Me.labS2)
        Me.MainPage.Controls.Add(Me.labS0)
        Me.MainPage.FinishEnabled = True
        Me.MainPage.HelpText = "With this wizard you can calculate geometry and common polygon characteristics. I" & _
            "f chosen, polygon label points and if possible the maximum polygon width can be " & _
            "calculated too. Then you enter the name of your result file and click ""Finish"""
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = "WizardPage1"
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'DepthCheckBox
        '
        Me.DepthCheckBox.AutoSize = True
        Me.DepthCheckBox.Location = New System.Drawing.Point(18, 156)
        Me.DepthCheckBox.Name = "chkDepth"
        Me.DepthCheckBox.Size = New System.Drawing.Size(143, 17)
        Me.DepthCheckBox.TabIndex = 25
        Me.DepthCheckBox.Text = "Calculate Polygon Depth"
        Me.DepthCheckBox.UseVisualStyleBackColor = True
        '
        'OptionGroup
        '
        Me.OptionGroup.Controls.Add(Me.NewOptionButton)
        Me.OptionGroup.Controls.Add(Me.SameOptionButton)
        Me.OptionGroup.Location = New System.Drawing.Point(15, 58)
        Me.OptionGroup.Name = "fraOption"
        Me.OptionGroup.Size = New System.Drawing.Size(254, 49)
        Me.OptionGroup.TabIndex = 24
        Me.OptionGroup.TabStop = False
        Me.OptionGroup.Text = "Option"
        Me.OptionGroup.Visible = False
        '
        'NewOptionButton
        '
        Me.NewOptionButton.AutoSize = True
        Me.NewOptionButton.Checked = True
        Me.NewOptionButton.Location = New System.Drawing.Point(145, 19)
        Me.NewOptionButton.Name = "opNew"
        Me.NewOptionButton.Size = New System.Drawing.Size(85, 17)
        Me.NewOptionButton.TabIndex = 1
        Me.NewOptionButton.TabStop = True
        Me.NewOptionButton.Text = "newString"
        Me.NewOptionButton.UseVisualStyleBackColor = True
        '
        'SameOptionButton
        '
        Me.SameOptionButton.AutoSize = True
        Me.SameOptionButton.Location = New System.Drawing.Point(16, 19)
        Me.SameOptionButton.Name = "opSame"
        Me.SameOptionButton.Size = New System.Drawing.Size(89, 17)
        Me.SameOptionButton.TabIndex = 0
        Me.SameOptionButton.Text = "today"
        Me.SameOptionButton.UseVisualStyleBackColor = True
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 129)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 130)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 30)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 110)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 16
        Me.labS2.Text = "Please enter the result feature...."
        Me.labS2.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Please select the layers to process...."
        '
        'FractionCheckBox
        '
        Me.FractionCheckBox.AutoSize = True
        Me.FractionCheckBox.Location = New System.Drawing.Point(18, 177)
        Me.FractionCheckBox.Name = "chkFract"
        Me.FractionCheckBox.Size = New System.Drawing.Size(157, 17)
        Me.FractionCheckBox.TabIndex = 26
        Me.FractionCheckBox.Text = "Calculate Polygon Fractal"
        Me.FractionCheckBox.UseVisualStyleBackColor = True
        '
        'PolygonCharacteristicsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PolygonCharacteristicsWizard"
        Me.Text = "Set Polygon Characteristics Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.OptionGroup.ResumeLayout(False)
        Me.OptionGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents OptionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NewOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents SameOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents DepthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FractionCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
