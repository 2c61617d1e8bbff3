Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolylinesToPointsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolylinesToPointsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.PositionCheck = New System.Windows.Forms.CheckBox
        Me.AngleGroup = New System.Windows.Forms.GroupBox
        Me.EndOption = New System.Windows.Forms.RadioButton
        Me.StartOption = New System.Windows.Forms.RadioButton
        Me.AngleCheck = New System.Windows.Forms.CheckBox
        Me.DuplicatesCheck = New System.Windows.Forms.CheckBox
        Me.PointModeGroup = New System.Windows.Forms.GroupBox
        Me.MiddleOption = New System.Windows.Forms.RadioButton
        Me.NodesOption = New System.Windows.Forms.RadioButton
        Me.VerticesOption = New System.Windows.Forms.RadioButton
        Me.ZmCheck = New System.Windows.Forms.CheckBox
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.AngleGroup.SuspendLayout()
        Me.PointModeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "ET GeoWizards"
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
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "None"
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
        Me.cmdResultShape.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.cmbLay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Point features:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Polyline features:"
        '
        'WizardPage2
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.AngleCheck)
        Me.SecondPage.Controls.Add(Me.ZmCheck)
        Me.SecondPage.Controls.Add(Me.PositionCheck)
        Me.SecondPage.Controls.Add(Me.AngleGroup)
        Me.SecondPage.Controls.Add(Me.DuplicatesCheck)
        Me.SecondPage.Controls.Add(Me.PointModeGroup)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = "None"
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'chkPos
        '
        Me.PositionCheck.AutoSize = True
        Me.PositionCheck.Location = New System.Drawing.Point(20, 89)
        Me.PositionCheck.Name = "chkPos"
        Me.PositionCheck.Size = New System.Drawing.Size(207, 17)
        Me.PositionCheck.TabIndex = 6
        Me.PositionCheck.Text = "Add POS field"
        Me.PositionCheck.UseVisualStyleBackColor = True
        '
        'fraAng
        '
        Me.AngleGroup.Controls.Add(Me.EndOption)
        Me.AngleGroup.Controls.Add(Me.StartOption)
        Me.AngleGroup.Location = New System.Drawing.Point(9, 158)
        Me.AngleGroup.Name = "fraAng"
        Me.AngleGroup.Size = New System.Drawing.Size(270, 36)
        Me.AngleGroup.TabIndex = 5
        Me.AngleGroup.TabStop = False
        Me.AngleGroup.Visible = False
        '
        'opEnd
        '
        Me.EndOption.AutoSize = True
        Me.EndOption.Location = New System.Drawing.Point(151, 12)
        Me.EndOption.Name = "opEnd"
        Me.EndOption.Size = New System.Drawing.Size(111, 17)
        Me.EndOption.TabIndex = 2
        Me.EndOption.Text = "LAST field value"
        Me.EndOption.UseVisualStyleBackColor = True
        '
        'opStart
        '
        Me.StartOption.AutoSize = True
        Me.StartOption.Checked = True
        Me.StartOption.Location = New System.Drawing.Point(11, 12)
        Me.StartOption.Name = "opStart"
        Me.StartOption.Size = New System.Drawing.Size(113, 17)
        Me.StartOption.TabIndex = 1
        Me.StartOption.TabStop = True
        Me.StartOption.Text = "FIRST field value"
        Me.StartOption.UseVisualStyleBackColor = True
        '
        'chkAngle
        '
        Me.AngleCheck.AutoSize = True
        Me.AngleCheck.Location = New System.Drawing.Point(19, 141)
        Me.AngleCheck.Name = "chkAngle"
        Me.AngleCheck.Size = New System.Drawing.Size(173, 17)
        Me.AngleCheck.TabIndex = 4
        Me.AngleCheck.Text = "Calculate direction of endpoints"
        Me.AngleCheck.UseVisualStyleBackColor = True
        '
        'chkDuplicates
        '
        Me.DuplicatesCheck.AutoSize = True
        Me.DuplicatesCheck.Location = New System.Drawing.Point(20, 63)
        Me.DuplicatesCheck.Name = "chkDuplicates"
        Me.DuplicatesCheck.Size = New System.Drawing.Size(149, 17)
        Me.DuplicatesCheck.TabIndex = 3
        Me.DuplicatesCheck.Text = "Remove duplicate points"
        Me.DuplicatesCheck.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.PointModeGroup.Controls.Add(Me.MiddleOption)
        Me.PointModeGroup.Controls.Add(Me.NodesOption)
        Me.PointModeGroup.Controls.Add(Me.VerticesOption)
        Me.PointModeGroup.Location = New System.Drawing.Point(3, 9)
        Me.PointModeGroup.Name = "GroupBox1"
        Me.PointModeGroup.Size = New System.Drawing.Size(276, 48)
        Me.PointModeGroup.TabIndex = 0
        Me.PointModeGroup.TabStop = False
        Me.PointModeGroup.Text = "Create points"
        '
        'opMiddle
        '
        Me.MiddleOption.AutoSize = True
        Me.MiddleOption.Location = New System.Drawing.Point(181, 19)
        Me.MiddleOption.Name = "opMiddle"
        Me.MiddleOption.Size = New System.Drawing.Size(88, 17)
        Me.MiddleOption.TabIndex = 2
        Me.MiddleOption.Text = "Midpoint list"
        Me.MiddleOption.UseVisualStyleBackColor = True
        '
        'opNodes
        '
        Me.NodesOption.AutoSize = True
        Me.NodesOption.Location = New System.Drawing.Point(97, 19)
        Me.NodesOption.Name = "opNodes"
        Me.NodesOption.Size = New System.Drawing.Size(56, 17)
        Me.NodesOption.TabIndex = 1
        Me.NodesOption.Text = "Nodes"
        Me.NodesOption.UseVisualStyleBackColor = True
        '
        'opVertices
        '
        Me.VerticesOption.AutoSize = True
        Me.VerticesOption.Checked = True
        Me.VerticesOption.Location = New System.Drawing.Point(6, 19)
        Me.VerticesOption.Name = "opVertices"
        Me.VerticesOption.Size = New System.Drawing.Size(63, 17)
        Me.VerticesOption.TabIndex = 0
        Me.VerticesOption.TabStop = True
        Me.VerticesOption.Text = "Vertices"
        Me.VerticesOption.UseVisualStyleBackColor = True
        '
        'chkZM
        '
        Me.ZmCheck.AutoSize = True
        Me.ZmCheck.Location = New System.Drawing.Point(20, 115)
        Me.ZmCheck.Name = "chkZM"
        Me.ZmCheck.Size = New System.Drawing.Size(93, 17)
        Me.ZmCheck.TabIndex = 7
        Me.ZmCheck.Text = "Respect M and Z values (if available)"
        Me.ZmCheck.UseVisualStyleBackColor = True
        Me.ZmCheck.Visible = False
        '
        'PolylinesToPointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PolylinesToPointsWizard"
        Me.Text = "Convert polyline to point features"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.AngleGroup.ResumeLayout(False)
        Me.AngleGroup.PerformLayout()
        Me.PointModeGroup.ResumeLayout(False)
        Me.PointModeGroup.PerformLayout()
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
    Friend WithEvents PointModeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MiddleOption As System.Windows.Forms.RadioButton
    Friend WithEvents NodesOption As System.Windows.Forms.RadioButton
    Friend WithEvents VerticesOption As System.Windows.Forms.RadioButton
    Friend WithEvents DuplicatesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AngleGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EndOption As System.Windows.Forms.RadioButton
    Friend WithEvents StartOption As System.Windows.Forms.RadioButton
    Friend WithEvents AngleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PositionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ZmCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
