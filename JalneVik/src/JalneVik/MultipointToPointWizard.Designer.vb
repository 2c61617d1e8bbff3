Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultipointToPointWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MultipointToPointWizard))
        Me.WizardControl = New NorlaTro.Wizard()
        Me.MainPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.StatusLabelOne = New System.Windows.Forms.Label()
        Me.StatusLabelZero = New System.Windows.Forms.Label()
        Me.ZmCheckBox = New System.Windows.Forms.CheckBox()
        Me.WizardControl.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.MainPage)
        Me.WizardControl.HelpTitle = "MultipointToPoint"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.MainPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'MainPage
        '
        Me.MainPage.BackEnabled = True
        Me.MainPage.Controls.Add(Me.ZmCheckBox)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.cmbLay)
        Me.MainPage.Controls.Add(Me.StatusLabelOne)
        Me.MainPage.Controls.Add(Me.StatusLabelZero)
        Me.MainPage.FinishEnabled = False
        Me.MainPage.HelpText = ""
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = "WizardPage1"
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 109)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 109)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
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
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'StatusLabelOne
        '
        Me.StatusLabelOne.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabelOne.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabelOne.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabelOne.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabelOne.Location = New System.Drawing.Point(15, 89)
        Me.StatusLabelOne.Name = "labS1"
        Me.StatusLabelOne.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabelOne.Size = New System.Drawing.Size(254, 17)
        Me.StatusLabelOne.TabIndex = 16
        Me.StatusLabelOne.Text = "Output shape file"
        Me.StatusLabelOne.Visible = False
        '
        'StatusLabelZero
        '
        Me.StatusLabelZero.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabelZero.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabelZero.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabelZero.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabelZero.Location = New System.Drawing.Point(15, 25)
        Me.StatusLabelZero.Name = "labS0"
        Me.StatusLabelZero.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabelZero.Size = New System.Drawing.Size(220, 17)
        Me.StatusLabelZero.TabIndex = 15
        Me.StatusLabelZero.Text = "Input multipoint feature class"
        '
        'ZmCheckBox
        '
        Me.ZmCheckBox.AutoSize = True
        Me.ZmCheckBox.Location = New System.Drawing.Point(18, 156)
        Me.ZmCheckBox.Name = "chkZM"
        Me.ZmCheckBox.Size = New System.Drawing.Size(93, 17)
        Me.ZmCheckBox.TabIndex = 20
        Me.ZmCheckBox.Text = "Enable Z and M"
        Me.ZmCheckBox.UseVisualStyleBackColor = True
        Me.ZmCheckBox.Visible = False
        '
        'MultipointToPointWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "MultipointToPointWizard"
        Me.Text = "Multipoint To Point"
        Me.WizardControl.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents StatusLabelOne As System.Windows.Forms.Label
    Public WithEvents StatusLabelZero As System.Windows.Forms.Label
    Friend WithEvents ZmCheckBox As System.Windows.Forms.CheckBox

End Class
End Namespace
