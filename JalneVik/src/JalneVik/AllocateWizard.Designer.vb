Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AllocateWizard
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
	Friend WithEvents Wizard1 As NorlaTro.Wizard
	Friend WithEvents WizardPage1 As NorlaTro.WizardPage
	Friend WithEvents WizardPage2 As NorlaTro.WizardPage
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AllocateWizard))
    Me.Wizard1 = New NorlaTro.Wizard
    Me.WizardPage1 = New NorlaTro.WizardPage
    Me.cmbFacType = New System.Windows.Forms.ComboBox
    Me.labF3 = New System.Windows.Forms.Label
    Me.cmbCustName = New System.Windows.Forms.ComboBox
    Me.labF2 = New System.Windows.Forms.Label
    Me.cmbFacName = New System.Windows.Forms.ComboBox
    Me.labF1 = New System.Windows.Forms.Label
    Me.cmbLay1 = New System.Windows.Forms.ComboBox
    Me.labS1 = New System.Windows.Forms.Label
    Me.cmbLay = New System.Windows.Forms.ComboBox
    Me.labS0 = New System.Windows.Forms.Label
    Me.WizardPage2 = New NorlaTro.WizardPage
    Me._txtNumFac = New System.Windows.Forms.TextBox
    Me.labS4 = New System.Windows.Forms.Label
    Me.cmdResultShape = New System.Windows.Forms.Button
    Me.txtResult = New System.Windows.Forms.TextBox
    Me.labS2 = New System.Windows.Forms.Label
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me._lblUnits = New System.Windows.Forms.Label
    Me._txtTolerance = New System.Windows.Forms.TextBox
    Me.cmdResult2 = New System.Windows.Forms.Button
    Me.txtResult2 = New System.Windows.Forms.TextBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.Wizard1.SuspendLayout()
    Me.WizardPage1.SuspendLayout()
    Me.WizardPage2.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'Wizard1
    '
    Me.Wizard1.Controls.Add(Me.WizardPage1)
    Me.Wizard1.Controls.Add(Me.WizardPage2)
    Me.Wizard1.HelpTitle = "Help Me"
    Me.Wizard1.Location = New System.Drawing.Point(12, 12)
    Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
    Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
    Me.Wizard1.Name = "Wizard1"
    Me.Wizard1.Pages.Add(Me.WizardPage1)
    Me.Wizard1.Pages.Add(Me.WizardPage2)
    Me.Wizard1.Size = New System.Drawing.Size(460, 290)
    Me.Wizard1.StartItemIndex = 0
    Me.Wizard1.TabIndex = 0
    '
    'WizardPage1
    '
    Me.WizardPage1.BackEnabled = True
    Me.WizardPage1.Controls.Add(Me.cmbFacType)
    Me.WizardPage1.Controls.Add(Me.labF3)
    Me.WizardPage1.Controls.Add(Me.cmbCustName)
    Me.WizardPage1.Controls.Add(Me.labF2)
    Me.WizardPage1.Controls.Add(Me.cmbFacName)
    Me.WizardPage1.Controls.Add(Me.labF1)
    Me.WizardPage1.Controls.Add(Me.cmbLay1)
    Me.WizardPage1.Controls.Add(Me.labS1)
    Me.WizardPage1.Controls.Add(Me.cmbLay)
    Me.WizardPage1.Controls.Add(Me.labS0)
    Me.WizardPage1.FinishEnabled = False
    Me.WizardPage1.HelpText = ""
    Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
    Me.WizardPage1.Name = "WizardPage1"
    Me.WizardPage1.NextEnabled = False
    Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
    Me.WizardPage1.TabIndex = 21
    Me.WizardPage1.TabStop = False
    '
    'cmbFacType
    '
    Me.cmbFacType.BackColor = System.Drawing.SystemColors.Window
    Me.cmbFacType.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbFacType.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbFacType.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbFacType.Location = New System.Drawing.Point(169, 90)
    Me.cmbFacType.Name = "cmbFacType"
    Me.cmbFacType.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbFacType.Size = New System.Drawing.Size(110, 22)
    Me.cmbFacType.TabIndex = 28
    Me.cmbFacType.Visible = False
    '
    'labF3
    '
    Me.labF3.AutoSize = True
    Me.labF3.BackColor = System.Drawing.SystemColors.Control
    Me.labF3.Cursor = System.Windows.Forms.Cursors.Default
    Me.labF3.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labF3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labF3.Location = New System.Drawing.Point(8, 90)
    Me.labF3.Name = "labF3"
    Me.labF3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labF3.Size = New System.Drawing.Size(140, 14)
    Me.labF3.TabIndex = 27
    Me.labF3.Text = "Numeric Facility Type field"
    Me.labF3.Visible = False
    '
    'cmbCustName
    '
    Me.cmbCustName.BackColor = System.Drawing.SystemColors.Window
    Me.cmbCustName.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbCustName.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbCustName.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbCustName.Location = New System.Drawing.Point(169, 172)
    Me.cmbCustName.Name = "cmbCustName"
    Me.cmbCustName.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbCustName.Size = New System.Drawing.Size(110, 22)
    Me.cmbCustName.TabIndex = 26
    Me.cmbCustName.Visible = False
    '
    'labF2
    '
    Me.labF2.AutoSize = True
    Me.labF2.BackColor = System.Drawing.SystemColors.Control
    Me.labF2.Cursor = System.Windows.Forms.Cursors.Default
    Me.labF2.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labF2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labF2.Location = New System.Drawing.Point(8, 175)
    Me.labF2.Name = "labF2"
    Me.labF2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labF2.Size = New System.Drawing.Size(156, 14)
    Me.labF2.TabIndex = 25
    Me.labF2.Text = "UniqueCustomers Symbology"
    Me.labF2.Visible = False
    '
    'cmbFacName
    '
    Me.cmbFacName.BackColor = System.Drawing.SystemColors.Window
    Me.cmbFacName.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbFacName.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbFacName.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbFacName.Location = New System.Drawing.Point(169, 62)
    Me.cmbFacName.Name = "cmbFacName"
    Me.cmbFacName.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbFacName.Size = New System.Drawing.Size(110, 22)
    Me.cmbFacName.TabIndex = 24
    Me.cmbFacName.Visible = False
    '
    'labF1
    '
    Me.labF1.AutoSize = True
    Me.labF1.BackColor = System.Drawing.SystemColors.Control
    Me.labF1.Cursor = System.Windows.Forms.Cursors.Default
    Me.labF1.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labF1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labF1.Location = New System.Drawing.Point(8, 65)
    Me.labF1.Name = "labF1"
    Me.labF1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labF1.Size = New System.Drawing.Size(143, 14)
    Me.labF1.TabIndex = 23
    Me.labF1.Text = "Facility Symbology Property"
    Me.labF1.Visible = False
    '
    'cmbLay1
    '
    Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
    Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbLay1.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbLay1.Location = New System.Drawing.Point(6, 142)
    Me.cmbLay1.Name = "cmbLay1"
    Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbLay1.Size = New System.Drawing.Size(273, 22)
    Me.cmbLay1.TabIndex = 22
    Me.cmbLay1.Visible = False
    '
    'labS1
    '
    Me.labS1.AutoSize = True
    Me.labS1.BackColor = System.Drawing.SystemColors.Control
    Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS1.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS1.Location = New System.Drawing.Point(8, 125)
    Me.labS1.Name = "labS1"
    Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS1.Size = New System.Drawing.Size(128, 14)
    Me.labS1.TabIndex = 21
    Me.labS1.Text = "2nd Facility Feature Class"
    Me.labS1.Visible = False
    '
    'cmbLay
    '
    Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
    Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbLay.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbLay.Location = New System.Drawing.Point(8, 34)
    Me.cmbLay.Name = "cmbLay"
    Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbLay.Size = New System.Drawing.Size(271, 22)
    Me.cmbLay.TabIndex = 17
    '
    'labS0
    '
    Me.labS0.AutoSize = True
    Me.labS0.BackColor = System.Drawing.SystemColors.Control
    Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS0.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS0.Location = New System.Drawing.Point(8, 16)
    Me.labS0.Name = "labS0"
    Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS0.Size = New System.Drawing.Size(113, 14)
    Me.labS0.TabIndex = 15
    Me.labS0.Text = "1st Facility Feature Class"
    '
    'WizardPage2
    '
    Me.WizardPage2.BackEnabled = True
    Me.WizardPage2.Controls.Add(Me.cmdResult2)
    Me.WizardPage2.Controls.Add(Me.txtResult2)
    Me.WizardPage2.Controls.Add(Me.Label1)
    Me.WizardPage2.Controls.Add(Me._txtNumFac)
    Me.WizardPage2.Controls.Add(Me.labS4)
    Me.WizardPage2.Controls.Add(Me.cmdResultShape)
    Me.WizardPage2.Controls.Add(Me.txtResult)
    Me.WizardPage2.Controls.Add(Me.labS2)
    Me.WizardPage2.Controls.Add(Me.GroupBox1)
    Me.WizardPage2.FinishEnabled = False
    Me.WizardPage2.HelpText = ""
    Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
    Me.WizardPage2.Name = "WizardPage2"
    Me.WizardPage2.NextEnabled = False
    Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
    Me.WizardPage2.TabIndex = 22
    Me.WizardPage2.TabStop = False
    '
    '_txtNumFac
    '
    Me._txtNumFac.BackColor = System.Drawing.SystemColors.Window
    Me._txtNumFac.Location = New System.Drawing.Point(207, 122)
    Me._txtNumFac.Name = "txtNumFac"
    Me._txtNumFac.Size = New System.Drawing.Size(72, 20)
    Me._txtNumFac.TabIndex = 44
    '
    'labS4
    '
    Me.labS4.BackColor = System.Drawing.SystemColors.Control
    Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS4.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS4.Location = New System.Drawing.Point(6, 125)
    Me.labS4.Name = "labS4"
    Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS4.Size = New System.Drawing.Size(195, 20)
    Me.labS4.TabIndex = 43
    Me.labS4.Text = "Enter Number of Service Territories"
    '
    'cmdResultShape
    '
    Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
    Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdResultShape.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
    Me.cmdResultShape.Location = New System.Drawing.Point(242, 37)
    Me.cmdResultShape.Name = "cmdResultShape"
    Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
    Me.cmdResultShape.TabIndex = 42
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
    Me.txtResult.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtResult.Location = New System.Drawing.Point(6, 38)
    Me.txtResult.MaxLength = 0
    Me.txtResult.Name = "txtResult"
    Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtResult.Size = New System.Drawing.Size(230, 20)
    Me.txtResult.TabIndex = 41
    Me.txtResult.Visible = False
    '
    'labS2
    '
    Me.labS2.BackColor = System.Drawing.SystemColors.Control
    Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS2.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS2.Location = New System.Drawing.Point(3, 17)
    Me.labS2.Name = "labS2"
    Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS2.Size = New System.Drawing.Size(261, 17)
    Me.labS2.TabIndex = 40
    Me.labS2.Text = "Specify desired location and name of target feature class"
    Me.labS2.Visible = False
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me._lblUnits)
    Me.GroupBox1.Controls.Add(Me._txtTolerance)
    Me.GroupBox1.Location = New System.Drawing.Point(6, 148)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(273, 46)
    Me.GroupBox1.TabIndex = 39
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Distance Between Customers (in feet):"
    '
    '_lblUnits
    '
    Me._lblUnits.AutoSize = True
    Me._lblUnits.Location = New System.Drawing.Point(128, 22)
    Me._lblUnits.Name = "lblUnits"
    Me._lblUnits.Size = New System.Drawing.Size(33, 13)
    Me._lblUnits.TabIndex = 36
    Me._lblUnits.Text = "(feet)"
    '
    '_txtTolerance
    '
    Me._txtTolerance.BackColor = System.Drawing.SystemColors.Window
    Me._txtTolerance.Location = New System.Drawing.Point(24, 19)
    Me._txtTolerance.Name = "txtTolerance"
    Me._txtTolerance.Size = New System.Drawing.Size(98, 20)
    Me._txtTolerance.TabIndex = 35
    '
    'cmdResult2
    '
    Me.cmdResult2.BackColor = System.Drawing.SystemColors.Control
    Me.cmdResult2.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdResult2.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdResult2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdResult2.Image = CType(resources.GetObject("cmdResult2.Image"), System.Drawing.Image)
    Me.cmdResult2.Location = New System.Drawing.Point(242, 92)
    Me.cmdResult2.Name = "cmdResult2"
    Me.cmdResult2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdResult2.Size = New System.Drawing.Size(25, 21)
    Me.cmdResult2.TabIndex = 47
    Me.cmdResult2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.cmdResult2.UseVisualStyleBackColor = False
    '
    'txtResult2
    '
    Me.txtResult2.AcceptsReturn = True
    Me.txtResult2.BackColor = System.Drawing.SystemColors.Window
    Me.txtResult2.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtResult2.Enabled = False
    Me.txtResult2.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtResult2.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtResult2.Location = New System.Drawing.Point(6, 92)
    Me.txtResult2.MaxLength = 0
    Me.txtResult2.Name = "txtResult2"
    Me.txtResult2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtResult2.Size = New System.Drawing.Size(230, 20)
    Me.txtResult2.TabIndex = 46
    '
    'Label1
    '
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(3, 71)
    Me.Label1.Name = "Label1"
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(261, 17)
    Me.Label1.TabIndex = 45
    Me.Label1.Text = "Specify desired location and name of target polygon feature class"
    '
    'AllocateWizard
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(484, 308)
    Me.Controls.Add(Me.Wizard1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = True
    Me.Name = "AllocateWizard"
    Me.Text = "Extend Feature Area"
    Me.Wizard1.ResumeLayout(False)
    Me.WizardPage1.ResumeLayout(False)
    Me.WizardPage1.PerformLayout()
    Me.WizardPage2.ResumeLayout(False)
    Me.WizardPage2.PerformLayout()
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Public WithEvents cmbLay As System.Windows.Forms.ComboBox
  Public WithEvents labS0 As System.Windows.Forms.Label
  Public WithEvents labS1 As System.Windows.Forms.Label
  Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
  Public WithEvents cmbFacName As System.Windows.Forms.ComboBox
  Public WithEvents labF1 As System.Windows.Forms.Label
  Public WithEvents cmbCustName As System.Windows.Forms.ComboBox
  Public WithEvents labF2 As System.Windows.Forms.Label
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents _lblUnits As System.Windows.Forms.Label
  Friend WithEvents _txtTolerance As System.Windows.Forms.TextBox
  Public WithEvents cmdResultShape As System.Windows.Forms.Button
  Public WithEvents txtResult As System.Windows.Forms.TextBox
  Public WithEvents labS2 As System.Windows.Forms.Label
  Public WithEvents labF3 As System.Windows.Forms.Label
  Public WithEvents cmbFacType As System.Windows.Forms.ComboBox
  Friend WithEvents _txtNumFac As System.Windows.Forms.TextBox
  Public WithEvents labS4 As System.Windows.Forms.Label
  Public WithEvents cmdResult2 As System.Windows.Forms.Button
  Public WithEvents txtResult2 As System.Windows.Forms.TextBox
  Public WithEvents Label1 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
