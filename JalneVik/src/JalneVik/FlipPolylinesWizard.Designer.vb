Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlipPolylinesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FlipPolylinesWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.FirstPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.SecondPage = New NorlaTro.WizardPage()
        Me.FlipPicture = New System.Windows.Forms.PictureBox()
        Me.RightOption = New System.Windows.Forms.RadioButton()
        Me.BottomOption = New System.Windows.Forms.RadioButton()
        Me.TopOption = New System.Windows.Forms.RadioButton()
        Me.LeftOption = New System.Windows.Forms.RadioButton()
        Me.LowerRightOption = New System.Windows.Forms.RadioButton()
        Me.UpperRightOption = New System.Windows.Forms.RadioButton()
        Me.LowerLeftOption = New System.Windows.Forms.RadioButton()
        Me.UpperLeftOption = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        CType(Me.FlipPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Flip Polylines"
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
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "Here we give general info on the wizard"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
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
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Enter a name for the output dataset:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select the layer with polylines to flip:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.FlipPicture)
        Me.SecondPage.Controls.Add(Me.RightOption)
        Me.SecondPage.Controls.Add(Me.BottomOption)
        Me.SecondPage.Controls.Add(Me.TopOption)
        Me.SecondPage.Controls.Add(Me.LeftOption)
        Me.SecondPage.Controls.Add(Me.LowerRightOption)
        Me.SecondPage.Controls.Add(Me.UpperRightOption)
        Me.SecondPage.Controls.Add(Me.LowerLeftOption)
        Me.SecondPage.Controls.Add(Me.UpperLeftOption)
        Me.SecondPage.Controls.Add(Me.Label2)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = "Here we give general info on the wizard"
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'FlipPicture
        '
        Me.FlipPicture.Image = Global.App.ImageResources.flip_ll
        Me.FlipPicture.InitialImage = Global.App.ImageResources.flip_ll
        Me.FlipPicture.Location = New System.Drawing.Point(74, 69)
        Me.FlipPicture.Name = "picFlip"
        Me.FlipPicture.Size = New System.Drawing.Size(124, 102)
        Me.FlipPicture.TabIndex = 27
        Me.FlipPicture.TabStop = False
        '
        'RightOption
        '
        Me.RightOption.AutoSize = True
        Me.RightOption.Location = New System.Drawing.Point(204, 110)
        Me.RightOption.Name = "opStart6"
        Me.RightOption.Size = New System.Drawing.Size(46, 17)
        Me.RightOption.TabIndex = 26
        Me.RightOption.Text = "Right"
        Me.RightOption.UseVisualStyleBackColor = True
        '
        'BottomOption
        '
        Me.BottomOption.AutoSize = True
        Me.BottomOption.Location = New System.Drawing.Point(122, 177)
        Me.BottomOption.Name = "opStart3"
        Me.BottomOption.Size = New System.Drawing.Size(53, 17)
        Me.BottomOption.TabIndex = 25
        Me.BottomOption.Text = "Bottom"
        Me.BottomOption.UseVisualStyleBackColor = True
        '
        'TopOption
        '
        Me.TopOption.AutoSize = True
        Me.TopOption.Location = New System.Drawing.Point(122, 46)
        Me.TopOption.Name = "opStart2"
        Me.TopOption.Size = New System.Drawing.Size(51, 17)
        Me.TopOption.TabIndex = 24
        Me.TopOption.Text = "Toop"
        Me.TopOption.UseVisualStyleBackColor = True
        '
        'LeftOption
        '
        Me.LeftOption.AutoSize = True
        Me.LeftOption.Location = New System.Drawing.Point(18, 110)
        Me.LeftOption.Name = "opStart7"
        Me.LeftOption.Size = New System.Drawing.Size(50, 17)
        Me.LeftOption.TabIndex = 23
        Me.LeftOption.Text = "Left"
        Me.LeftOption.UseVisualStyleBackColor = True
        '
        'LowerRightOption
        '
        Me.LowerRightOption.AutoSize = True
        Me.LowerRightOption.Location = New System.Drawing.Point(204, 177)
        Me.LowerRightOption.Name = "opStart0"
        Me.LowerRightOption.Size = New System.Drawing.Size(77, 17)
        Me.LowerRightOption.TabIndex = 22
        Me.LowerRightOption.Text = "Lower right"
        Me.LowerRightOption.UseVisualStyleBackColor = True
        '
        'UpperRightOption
        '
        Me.UpperRightOption.AutoSize = True
        Me.UpperRightOption.Location = New System.Drawing.Point(204, 46)
        Me.UpperRightOption.Name = "opStart1"
        Me.UpperRightOption.Size = New System.Drawing.Size(75, 17)
        Me.UpperRightOption.TabIndex = 21
        Me.UpperRightOption.Text = "Upper right"
        Me.UpperRightOption.UseVisualStyleBackColor = True
        '
        'LowerLeftOption
        '
        Me.LowerLeftOption.AutoSize = True
        Me.LowerLeftOption.Checked = True
        Me.LowerLeftOption.Location = New System.Drawing.Point(18, 177)
        Me.LowerLeftOption.Name = "opStart5"
        Me.LowerLeftOption.Size = New System.Drawing.Size(81, 17)
        Me.LowerLeftOption.TabIndex = 20
        Me.LowerLeftOption.TabStop = True
        Me.LowerLeftOption.Text = "Lower Left"
        Me.LowerLeftOption.UseVisualStyleBackColor = True
        '
        'UpperLeftOption
        '
        Me.UpperLeftOption.AutoSize = True
        Me.UpperLeftOption.Location = New System.Drawing.Point(18, 46)
        Me.UpperLeftOption.Name = "opStart4"
        Me.UpperLeftOption.Size = New System.Drawing.Size(79, 17)
        Me.UpperLeftOption.TabIndex = 19
        Me.UpperLeftOption.Text = "Upper Left"
        Me.UpperLeftOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(264, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Specify the starting point for each polyline:"
        '
        'FlipPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FlipPolylinesWizard"
        Me.Text = "Flip Polylines Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        CType(Me.FlipPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RightOption As System.Windows.Forms.RadioButton
    Friend WithEvents BottomOption As System.Windows.Forms.RadioButton
    Friend WithEvents TopOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpperRightOption As System.Windows.Forms.RadioButton
    Friend WithEvents LowerRightOption As System.Windows.Forms.RadioButton
    Friend WithEvents LeftOption As System.Windows.Forms.RadioButton
    Friend WithEvents LowerLeftOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpperLeftOption As System.Windows.Forms.RadioButton
    Friend WithEvents FlipPicture As System.Windows.Forms.PictureBox
End Class
End Namespace
