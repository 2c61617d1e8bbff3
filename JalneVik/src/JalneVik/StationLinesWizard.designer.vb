Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StationLinesWizard
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StationLinesWizard))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.FirstPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.SecondPage = New NorlaTro.WizardPage()
        Me.SideGroupBox = New System.Windows.Forms.GroupBox()
        Me.Side2Option = New System.Windows.Forms.RadioButton()
        Me.Side1Option = New System.Windows.Forms.RadioButton()
        Me.Side0Option = New System.Windows.Forms.RadioButton()
        Me.LengthGroupBox = New System.Windows.Forms.GroupBox()
        Me.Length2Option = New System.Windows.Forms.RadioButton()
        Me.Length1Option = New System.Windows.Forms.RadioButton()
        Me.Length0Option = New System.Windows.Forms.RadioButton()
        Me.LengthUnitsLabel = New System.Windows.Forms.Label()
        Me.LengthTextBox = New System.Windows.Forms.TextBox()
        Me.StationGroupBox = New System.Windows.Forms.GroupBox()
        Me.StationUnitsLabel = New System.Windows.Forms.Label()
        Me.StationDistTextBox = New System.Windows.Forms.TextBox()
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.SideGroupBox.SuspendLayout()
        Me.LengthGroupBox.SuspendLayout()
        Me.StationGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.AutoSize = True
        Me.MainWizard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Station Lines Wizard"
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
        Me.FirstPage.FinishEnabled = True
        Me.FirstPage.HelpText = Global.App.ResourceLoader.GetString(211843)
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.PageScaled = False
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
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 140)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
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
        Me.labS1.Text = "Select location for StationLineses:"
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
        Me.labS0.Text = "Select layer of StationLines"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.SideGroupBox)
        Me.SecondPage.Controls.Add(Me.LengthGroupBox)
        Me.SecondPage.Controls.Add(Me.StationGroupBox)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = Global.App.ResourceLoader.GetString(212023)
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.PageScaled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'SideGroupBox
        '
        Me.SideGroupBox.Controls.Add(Me.Side2Option)
        Me.SideGroupBox.Controls.Add(Me.Side1Option)
        Me.SideGroupBox.Controls.Add(Me.Side0Option)
        Me.SideGroupBox.Location = New System.Drawing.Point(6, 151)
        Me.SideGroupBox.Name = "GroupBox3"
        Me.SideGroupBox.Size = New System.Drawing.Size(269, 43)
        Me.SideGroupBox.TabIndex = 28
        Me.SideGroupBox.TabStop = False
        Me.SideGroupBox.Text = "Position"
        '
        'Side2Option
        '
        Me.Side2Option.AutoSize = True
        Me.Side2Option.Location = New System.Drawing.Point(201, 20)
        Me.Side2Option.Name = "opSide2"
        Me.Side2Option.Size = New System.Drawing.Size(50, 17)
        Me.Side2Option.TabIndex = 2
        Me.Side2Option.Text = "Right"
        Me.Side2Option.UseVisualStyleBackColor = True
        '
        'Side1Option
        '
        Me.Side1Option.AutoSize = True
        Me.Side1Option.Location = New System.Drawing.Point(112, 20)
        Me.Side1Option.Name = "opSide1"
        Me.Side1Option.Size = New System.Drawing.Size(43, 17)
        Me.Side1Option.TabIndex = 1
        Me.Side1Option.Text = "Left"
        Me.Side1Option.UseVisualStyleBackColor = True
        '
        'Side0Option
        '
        Me.Side0Option.AutoSize = True
        Me.Side0Option.Checked = True
        Me.Side0Option.Location = New System.Drawing.Point(19, 20)
        Me.Side0Option.Name = "opSide0"
        Me.Side0Option.Size = New System.Drawing.Size(47, 17)
        Me.Side0Option.TabIndex = 0
        Me.Side0Option.TabStop = True
        Me.Side0Option.Text = "Both"
        Me.Side0Option.UseVisualStyleBackColor = True
        '
        'LengthGroupBox
        '
        Me.LengthGroupBox.Controls.Add(Me.Length2Option)
        Me.LengthGroupBox.Controls.Add(Me.Length1Option)
        Me.LengthGroupBox.Controls.Add(Me.Length0Option)
        Me.LengthGroupBox.Controls.Add(Me.LengthUnitsLabel)
        Me.LengthGroupBox.Controls.Add(Me.LengthTextBox)
        Me.LengthGroupBox.Location = New System.Drawing.Point(6, 72)
        Me.LengthGroupBox.Name = "GroupBox2"
        Me.LengthGroupBox.Size = New System.Drawing.Size(273, 73)
        Me.LengthGroupBox.TabIndex = 27
        Me.LengthGroupBox.TabStop = False
        Me.LengthGroupBox.Text = "Options"
        '
        'Length2Option
        '
        Me.Length2Option.AutoSize = True
        Me.Length2Option.Location = New System.Drawing.Point(204, 19)
        Me.Length2Option.Name = "opLen2"
        Me.Length2Option.Size = New System.Drawing.Size(60, 17)
        Me.Length2Option.TabIndex = 30
        Me.Length2Option.Text = "Length"
        Me.Length2Option.UseVisualStyleBackColor = True
        '
        'Length1Option
        '
        Me.Length1Option.AutoSize = True
        Me.Length1Option.Location = New System.Drawing.Point(112, 19)
        Me.Length1Option.Name = "opLen1"
        Me.Length1Option.Size = New System.Drawing.Size(58, 17)
        Me.Length1Option.TabIndex = 29
        Me.Length1Option.Text = "Length"
        Me.Length1Option.UseVisualStyleBackColor = True
        '
        'Length0Option
        '
        Me.Length0Option.AutoSize = True
        Me.Length0Option.Checked = True
        Me.Length0Option.Location = New System.Drawing.Point(19, 19)
        Me.Length0Option.Name = "opLen0"
        Me.Length0Option.Size = New System.Drawing.Size(67, 17)
        Me.Length0Option.TabIndex = 28
        Me.Length0Option.TabStop = True
        Me.Length0Option.Text = "Distance "
        Me.Length0Option.UseVisualStyleBackColor = True
        '
        'LengthUnitsLabel
        '
        Me.LengthUnitsLabel.AutoSize = True
        Me.LengthUnitsLabel.Location = New System.Drawing.Point(151, 48)
        Me.LengthUnitsLabel.Name = "lblUnits"
        Me.LengthUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.LengthUnitsLabel.TabIndex = 27
        Me.LengthUnitsLabel.Text = "Units"
        '
        'LengthTextBox
        '
        Me.LengthTextBox.Location = New System.Drawing.Point(23, 45)
        Me.LengthTextBox.Name = "txtLen"
        Me.LengthTextBox.Size = New System.Drawing.Size(122, 20)
        Me.LengthTextBox.TabIndex = 26
        Me.LengthTextBox.Text = "10"
        '
        'StationGroupBox
        '
        Me.StationGroupBox.Controls.Add(Me.StationUnitsLabel)
        Me.StationGroupBox.Controls.Add(Me.StationDistTextBox)
        Me.StationGroupBox.Location = New System.Drawing.Point(6, 17)
        Me.StationGroupBox.Name = "GroupBox1"
        Me.StationGroupBox.Size = New System.Drawing.Size(273, 46)
        Me.StationGroupBox.TabIndex = 26
        Me.StationGroupBox.TabStop = False
        Me.StationGroupBox.Text = "Station Spacing"
        '
        'StationUnitsLabel
        '
        Me.StationUnitsLabel.AutoSize = True
        Me.StationUnitsLabel.Location = New System.Drawing.Point(151, 24)
        Me.StationUnitsLabel.Name = "labUnits1"
        Me.StationUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.StationUnitsLabel.TabIndex = 28
        Me.StationUnitsLabel.Text = "Units"
        '
        'StationDistTextBox
        '
        Me.StationDistTextBox.Location = New System.Drawing.Point(23, 20)
        Me.StationDistTextBox.Name = "txtStationDist"
        Me.StationDistTextBox.Size = New System.Drawing.Size(122, 20)
        Me.StationDistTextBox.TabIndex = 20
        '
        'StationLinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "StationLinesWizard"
        Me.Text = "Station Lines Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SideGroupBox.ResumeLayout(False)
        Me.SideGroupBox.PerformLayout()
        Me.LengthGroupBox.ResumeLayout(False)
        Me.LengthGroupBox.PerformLayout()
        Me.StationGroupBox.ResumeLayout(False)
        Me.StationGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SideGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LengthGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LengthUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents LengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents StationDistTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Side2Option As System.Windows.Forms.RadioButton
    Friend WithEvents Side1Option As System.Windows.Forms.RadioButton
    Friend WithEvents Side0Option As System.Windows.Forms.RadioButton
    Friend WithEvents StationUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents Length2Option As System.Windows.Forms.RadioButton
    Friend WithEvents Length1Option As System.Windows.Forms.RadioButton
    Friend WithEvents Length0Option As System.Windows.Forms.RadioButton
#End Region
End Class
End Namespace
