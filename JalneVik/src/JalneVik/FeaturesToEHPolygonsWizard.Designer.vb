Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FeaturesToEHPolygonsWizard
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FeaturesToEHPolygonsWizard))
        Me.Wizard = New NorlaTro.Wizard
        Me.MainPage = New NorlaTro.WizardPage
        Me.OrientGroup = New System.Windows.Forms.GroupBox
        Me.Orient2Option = New System.Windows.Forms.RadioButton
        Me.Orient1Option = New System.Windows.Forms.RadioButton
        Me.Orient0Option = New System.Windows.Forms.RadioButton
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.ExpandGroup = New System.Windows.Forms.GroupBox
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ExpandTextBox = New System.Windows.Forms.TextBox
        Me.Wizard.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.OrientGroup.SuspendLayout()
        Me.ExpandGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard
        '
        Me.Wizard.Controls.Add(Me.MainPage)
        Me.Wizard.HelpTitle = "Wizard Workflow"
        Me.Wizard.Location = New System.Drawing.Point(12, 12)
        Me.Wizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard.Name = "Wizard1"
        Me.Wizard.Pages.Add(Me.MainPage)
        Me.Wizard.Size = New System.Drawing.Size(460, 290)
        Me.Wizard.StartItemIndex = 0
        Me.Wizard.TabIndex = 0
        '
        'MainPage
        '
        Me.MainPage.BackEnabled = True
        Me.MainPage.Controls.Add(Me.ExpandGroup)
        Me.MainPage.Controls.Add(Me.OrientGroup)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.cmbLay)
        Me.MainPage.Controls.Add(Me.labS1)
        Me.MainPage.Controls.Add(Me.labS0)
        Me.MainPage.FinishEnabled = False
        Me.MainPage.HelpText = "Clips one polygon feature class by another polygon feature class. Output polygon " & _
            "features will only be those polygons which overlap with the features in the clip" & _
            " polygons layer."
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = "WizardPage1"
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'OrientGroup
        '
        Me.OrientGroup.Controls.Add(Me.Orient2Option)
        Me.OrientGroup.Controls.Add(Me.Orient1Option)
        Me.OrientGroup.Controls.Add(Me.Orient0Option)
        Me.OrientGroup.Location = New System.Drawing.Point(6, 114)
        Me.OrientGroup.Name = "GroupBox2"
        Me.OrientGroup.Size = New System.Drawing.Size(273, 81)
        Me.OrientGroup.TabIndex = 20
        Me.OrientGroup.TabStop = False
        Me.OrientGroup.Text = "Orientation"
        '
        'Orient2Option
        '
        Me.Orient2Option.AutoSize = True
        Me.Orient2Option.Location = New System.Drawing.Point(6, 61)
        Me.Orient2Option.Name = "opOrient2"
        Me.Orient2Option.Size = New System.Drawing.Size(187, 17)
        Me.Orient2Option.TabIndex = 2
        Me.Orient2Option.Text = "North - south, east - west"
        Me.Orient2Option.UseVisualStyleBackColor = True
        '
        'Orient1Option
        '
        Me.Orient1Option.AutoSize = True
        Me.Orient1Option.Location = New System.Drawing.Point(6, 38)
        Me.Orient1Option.Name = "opOrient1"
        Me.Orient1Option.Size = New System.Drawing.Size(243, 17)
        Me.Orient1Option.TabIndex = 1
        Me.Orient1Option.Text = "Planar regardless of projection"
        Me.Orient1Option.UseVisualStyleBackColor = True
        '
        'Orient0Option
        '
        Me.Orient0Option.AutoSize = True
        Me.Orient0Option.Checked = True
        Me.Orient0Option.Location = New System.Drawing.Point(6, 15)
        Me.Orient0Option.Name = "opOrient0"
        Me.Orient0Option.Size = New System.Drawing.Size(265, 17)
        Me.Orient0Option.TabIndex = 0
        Me.Orient0Option.TabStop = True
        Me.Orient0Option.Text = "Geodesic based on holding true direction and distance"
        Me.Orient0Option.UseVisualStyleBackColor = True
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 88)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 88)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 36)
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
        Me.labS1.Location = New System.Drawing.Point(15, 68)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Specify the output location for the shapefile"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select a polygon layer"
        '
        'ExpandGroup
        '
        Me.ExpandGroup.Controls.Add(Me.ExpandTextBox)
        Me.ExpandGroup.Controls.Add(Me.UnitsLabel)
        Me.ExpandGroup.Location = New System.Drawing.Point(6, 114)
        Me.ExpandGroup.Name = "GroupBox3"
        Me.ExpandGroup.Size = New System.Drawing.Size(273, 81)
        Me.ExpandGroup.TabIndex = 21
        Me.ExpandGroup.TabStop = False
        Me.ExpandGroup.Text = "Expand By Percentage"
        Me.ExpandGroup.Visible = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(141, 34)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 34
        Me.UnitsLabel.Text = "Units"
        '
        'ExpandTextBox
        '
        Me.ExpandTextBox.Location = New System.Drawing.Point(12, 31)
        Me.ExpandTextBox.Name = "txtExpand"
        Me.ExpandTextBox.Size = New System.Drawing.Size(77, 20)
        Me.ExpandTextBox.TabIndex = 35
        Me.ExpandTextBox.Text = "50"
        '
        'FeaturesToEHPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FeaturesToEHPolygonsWizard"
        Me.Text = "Points To Polygon"
        Me.Wizard.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.OrientGroup.ResumeLayout(False)
        Me.OrientGroup.PerformLayout()
        Me.ExpandGroup.ResumeLayout(False)
        Me.ExpandGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Wizard As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents OrientGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Orient2Option As System.Windows.Forms.RadioButton
    Friend WithEvents Orient1Option As System.Windows.Forms.RadioButton
    Friend WithEvents Orient0Option As System.Windows.Forms.RadioButton
    Friend WithEvents ExpandGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ExpandTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
