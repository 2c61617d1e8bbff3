Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpiderAttributesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpiderAttributesWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmbDestLink = New System.Windows.Forms.ComboBox
        Me.labF2 = New System.Windows.Forms.Label
        Me.cmbCentersLink = New System.Windows.Forms.ComboBox
        Me.labF1 = New System.Windows.Forms.Label
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.ToleranceGroup = New System.Windows.Forms.GroupBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox
        Me.ClosestCheckBox = New System.Windows.Forms.CheckBox
        Me.ConnectOptionsGroup = New System.Windows.Forms.GroupBox
        Me.MiddleOption = New System.Windows.Forms.RadioButton
        Me.ClosestOption = New System.Windows.Forms.RadioButton
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.ToleranceGroup.SuspendLayout()
        Me.ConnectOptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Spider Where You Want"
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
        'WizardPage1
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmbDestLink)
        Me.FirstPage.Controls.Add(Me.labF2)
        Me.FirstPage.Controls.Add(Me.cmbCentersLink)
        Me.FirstPage.Controls.Add(Me.labF1)
        Me.FirstPage.Controls.Add(Me.cmbLay1)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS2)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "Set Parameters and Press Next >"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmbDestLink
        '
        Me.cmbDestLink.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDestLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDestLink.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDestLink.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDestLink.Location = New System.Drawing.Point(169, 110)
        Me.cmbDestLink.Name = "cmbDestLink"
        Me.cmbDestLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDestLink.Size = New System.Drawing.Size(110, 22)
        Me.cmbDestLink.TabIndex = 26
        Me.cmbDestLink.Visible = False
        '
        'labF2
        '
        Me.labF2.BackColor = System.Drawing.SystemColors.Control
        Me.labF2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labF2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labF2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labF2.Location = New System.Drawing.Point(167, 71)
        Me.labF2.Name = "labF2"
        Me.labF2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labF2.Size = New System.Drawing.Size(112, 33)
        Me.labF2.TabIndex = 25
        Me.labF2.Text = "Links from Destinatins layer"
        Me.labF2.Visible = False
        '
        'cmbCentersLink
        '
        Me.cmbCentersLink.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCentersLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCentersLink.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCentersLink.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCentersLink.Location = New System.Drawing.Point(169, 34)
        Me.cmbCentersLink.Name = "cmbCentersLink"
        Me.cmbCentersLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCentersLink.Size = New System.Drawing.Size(110, 22)
        Me.cmbCentersLink.TabIndex = 24
        Me.cmbCentersLink.Visible = False
        '
        'labF1
        '
        Me.labF1.BackColor = System.Drawing.SystemColors.Control
        Me.labF1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labF1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labF1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labF1.Location = New System.Drawing.Point(167, 16)
        Me.labF1.Name = "labF1"
        Me.labF1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labF1.Size = New System.Drawing.Size(102, 15)
        Me.labF1.TabIndex = 23
        Me.labF1.Text = "Links from Origins"
        Me.labF1.Visible = False
        '
        'cmbLay1
        '
        Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay1.Location = New System.Drawing.Point(8, 110)
        Me.cmbLay1.Name = "cmbLay1"
        Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay1.Size = New System.Drawing.Size(143, 22)
        Me.cmbLay1.TabIndex = 22
        Me.cmbLay1.Visible = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(8, 71)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(143, 33)
        Me.labS1.TabIndex = 21
        Me.labS1.Text = "Destinations layer"
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 164)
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
        Me.txtResult.Location = New System.Drawing.Point(8, 165)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(230, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(8, 34)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(143, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(8, 145)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(261, 17)
        Me.labS2.TabIndex = 16
        Me.labS2.Text = "Select Name and Path of Output Lines File :"
        Me.labS2.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(8, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(143, 15)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Origins layer"
        '
        'WizardPage2
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.ToleranceGroup)
        Me.SecondPage.Controls.Add(Me.ClosestCheckBox)
        Me.SecondPage.Controls.Add(Me.ConnectOptionsGroup)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = "Set Parameters and Press Next >"
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'GroupBox1
        '
        Me.ToleranceGroup.Controls.Add(Me.labS3)
        Me.ToleranceGroup.Controls.Add(Me.UnitsLabel)
        Me.ToleranceGroup.Controls.Add(Me.ToleranceTextBox)
        Me.ToleranceGroup.Location = New System.Drawing.Point(18, 45)
        Me.ToleranceGroup.Name = "GroupBox1"
        Me.ToleranceGroup.Size = New System.Drawing.Size(252, 80)
        Me.ToleranceGroup.TabIndex = 39
        Me.ToleranceGroup.TabStop = False
        Me.ToleranceGroup.Text = "Spatial Tolerance"
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(21, 46)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(225, 30)
        Me.labS3.TabIndex = 37
        Me.labS3.Text = "Max candidate points distance from destituency points to consider : "
        '
        'lblUnits
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(128, 22)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 36
        Me.UnitsLabel.Text = "Units"
        '
        'txtTolerance
        '
        Me.ToleranceTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ToleranceTextBox.Location = New System.Drawing.Point(24, 19)
        Me.ToleranceTextBox.Name = "txtTolerance"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(98, 20)
        Me.ToleranceTextBox.TabIndex = 35
        '
        'chkClosest
        '
        Me.ClosestCheckBox.Location = New System.Drawing.Point(6, 13)
        Me.ClosestCheckBox.Name = "chkClosest"
        Me.ClosestCheckBox.Size = New System.Drawing.Size(273, 31)
        Me.ClosestCheckBox.TabIndex = 38
        Me.ClosestCheckBox.Text = "Don't look for the closest destination points  to connect  when calculating the l" & _
            "ines between origin points and destination area "
        Me.ClosestCheckBox.UseVisualStyleBackColor = True
        '
        'fraConnectOptions
        '
        Me.ConnectOptionsGroup.Controls.Add(Me.MiddleOption)
        Me.ConnectOptionsGroup.Controls.Add(Me.ClosestOption)
        Me.ConnectOptionsGroup.Location = New System.Drawing.Point(18, 128)
        Me.ConnectOptionsGroup.Name = "fraConnectOptions"
        Me.ConnectOptionsGroup.Size = New System.Drawing.Size(252, 67)
        Me.ConnectOptionsGroup.TabIndex = 36
        Me.ConnectOptionsGroup.TabStop = False
        Me.ConnectOptionsGroup.Text = "Connect to"
        '
        'opMiddle
        '
        Me.MiddleOption.AutoSize = True
        Me.MiddleOption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MiddleOption.Location = New System.Drawing.Point(16, 44)
        Me.MiddleOption.Name = "opMiddle"
        Me.MiddleOption.Size = New System.Drawing.Size(205, 17)
        Me.MiddleOption.TabIndex = 1
        Me.MiddleOption.TabStop = True
        Me.MiddleOption.Text = "Center of destinations area(points)"
        Me.MiddleOption.UseVisualStyleBackColor = True
        '
        'opDestClosest
        '
        Me.ClosestOption.AutoSize = True
        Me.ClosestOption.Checked = True
        Me.ClosestOption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClosestOption.Location = New System.Drawing.Point(16, 20)
        Me.ClosestOption.Name = "opDestClosest"
        Me.ClosestOption.Size = New System.Drawing.Size(210, 17)
        Me.ClosestOption.TabIndex = 0
        Me.ClosestOption.TabStop = True
        Me.ClosestOption.Text = "Closest destination point on its line"
        Me.ClosestOption.UseVisualStyleBackColor = True
        '
        'SpiderAttributesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SpiderAttributesWizard"
        Me.Text = "Spider Where You Want"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.ToleranceGroup.ResumeLayout(False)
        Me.ToleranceGroup.PerformLayout()
        Me.ConnectOptionsGroup.ResumeLayout(False)
        Me.ConnectOptionsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents ConnectOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MiddleOption As System.Windows.Forms.RadioButton
    Friend WithEvents ClosestOption As System.Windows.Forms.RadioButton
    Public WithEvents cmbCentersLink As System.Windows.Forms.ComboBox
    Public WithEvents labF1 As System.Windows.Forms.Label
    Public WithEvents cmbDestLink As System.Windows.Forms.ComboBox
    Public WithEvents labF2 As System.Windows.Forms.Label
    Friend WithEvents ClosestCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToleranceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
End Class
End Namespace
