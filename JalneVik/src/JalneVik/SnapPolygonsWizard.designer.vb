Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SnapPolygonsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SnapPolygonsWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.LayerComboBox1 = New System.Windows.Forms.ComboBox
        Me.StepOneLabel = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.StepTwoLabel = New System.Windows.Forms.Label
        Me.StepZeroLabel = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
        Me.VertexEdgeRadio = New System.Windows.Forms.RadioButton
        Me.EdgeRadio = New System.Windows.Forms.RadioButton
        Me.VertexRadio = New System.Windows.Forms.RadioButton
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox
        Me.StepThreeLabel = New System.Windows.Forms.Label
        Me.OptionsGroupBox1 = New System.Windows.Forms.GroupBox
        Me.InsertRadio = New System.Windows.Forms.RadioButton
        Me.VerticesRadio = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.WizardControl.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.OptionsGroupBox.SuspendLayout()
        Me.OptionsGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.FirstPage)
        Me.WizardControl.Controls.Add(Me.SecondPage)
        Me.WizardControl.HelpTitle = "Snap Polygons"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.FirstPage)
        Me.WizardControl.Pages.Add(Me.SecondPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.LayerComboBox1)
        Me.FirstPage.Controls.Add(Me.StepOneLabel)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.StepTwoLabel)
        Me.FirstPage.Controls.Add(Me.StepZeroLabel)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "Select a feature." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'LayerComboBox1
        '
        Me.LayerComboBox1.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox1.Location = New System.Drawing.Point(15, 100)
        Me.LayerComboBox1.Name = "cmbLay1"
        Me.LayerComboBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox1.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox1.TabIndex = 21
        Me.LayerComboBox1.Visible = False
        '
        'StepOneLabel
        '
        Me.StepOneLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StepOneLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StepOneLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepOneLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StepOneLabel.Location = New System.Drawing.Point(15, 80)
        Me.StepOneLabel.Name = "labS1"
        Me.StepOneLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepOneLabel.Size = New System.Drawing.Size(254, 17)
        Me.StepOneLabel.TabIndex = 20
        Me.StepOneLabel.Text = "Apply topology from:"
        Me.StepOneLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 161)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 162)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'StepTwoLabel
        '
        Me.StepTwoLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StepTwoLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StepTwoLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepTwoLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StepTwoLabel.Location = New System.Drawing.Point(15, 141)
        Me.StepTwoLabel.Name = "labS2"
        Me.StepTwoLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepTwoLabel.Size = New System.Drawing.Size(254, 17)
        Me.StepTwoLabel.TabIndex = 16
        Me.StepTwoLabel.Text = "Save resulting feature in:"
        Me.StepTwoLabel.Visible = False
        '
        'StepZeroLabel
        '
        Me.StepZeroLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StepZeroLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StepZeroLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepZeroLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StepZeroLabel.Location = New System.Drawing.Point(15, 25)
        Me.StepZeroLabel.Name = "labS0"
        Me.StepZeroLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepZeroLabel.Size = New System.Drawing.Size(177, 17)
        Me.StepZeroLabel.TabIndex = 15
        Me.StepZeroLabel.Text = "Polygons layer to snap:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.OptionsGroupBox1)
        Me.SecondPage.Controls.Add(Me.OptionsGroupBox)
        Me.SecondPage.Controls.Add(Me.UnitsLabel)
        Me.SecondPage.Controls.Add(Me.ToleranceTextBox)
        Me.SecondPage.Controls.Add(Me.StepThreeLabel)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = "Select a feature." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Controls.Add(Me.VertexEdgeRadio)
        Me.OptionsGroupBox.Controls.Add(Me.EdgeRadio)
        Me.OptionsGroupBox.Controls.Add(Me.VertexRadio)
        Me.OptionsGroupBox.Location = New System.Drawing.Point(6, 144)
        Me.OptionsGroupBox.Name = "fraOptions"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(276, 50)
        Me.OptionsGroupBox.TabIndex = 33
        Me.OptionsGroupBox.TabStop = False
        Me.OptionsGroupBox.Text = "Snap to:"
        '
        'VertexEdgeRadio
        '
        Me.VertexEdgeRadio.AutoSize = True
        Me.VertexEdgeRadio.Checked = True
        Me.VertexEdgeRadio.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VertexEdgeRadio.Location = New System.Drawing.Point(156, 20)
        Me.VertexEdgeRadio.Name = "opVE"
        Me.VertexEdgeRadio.Size = New System.Drawing.Size(117, 17)
        Me.VertexEdgeRadio.TabIndex = 2
        Me.VertexEdgeRadio.TabStop = True
        Me.VertexEdgeRadio.Text = "Vertices and edges"
        Me.VertexEdgeRadio.UseVisualStyleBackColor = True
        '
        'EdgeRadio
        '
        Me.EdgeRadio.AutoSize = True
        Me.EdgeRadio.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EdgeRadio.Location = New System.Drawing.Point(67, 20)
        Me.EdgeRadio.Name = "opE1"
        Me.EdgeRadio.Size = New System.Drawing.Size(89, 17)
        Me.EdgeRadio.TabIndex = 1
        Me.EdgeRadio.TabStop = True
        Me.EdgeRadio.Text = "Edges only"
        Me.EdgeRadio.UseVisualStyleBackColor = True
        '
        'VertexRadio
        '
        Me.VertexRadio.AutoSize = True
        Me.VertexRadio.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VertexRadio.Location = New System.Drawing.Point(6, 20)
        Me.VertexRadio.Name = "opV1"
        Me.VertexRadio.Size = New System.Drawing.Size(63, 17)
        Me.VertexRadio.TabIndex = 0
        Me.VertexRadio.TabStop = True
        Me.VertexRadio.Text = "Vertices"
        Me.VertexRadio.UseVisualStyleBackColor = True
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(202, 38)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 32
        Me.UnitsLabel.Text = "Units"
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.ToleranceTextBox.Location = New System.Drawing.Point(12, 35)
        Me.ToleranceTextBox.Name = "txtTolerance"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(184, 20)
        Me.ToleranceTextBox.TabIndex = 25
        '
        'StepThreeLabel
        '
        Me.StepThreeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.StepThreeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StepThreeLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepThreeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StepThreeLabel.Location = New System.Drawing.Point(9, 15)
        Me.StepThreeLabel.Name = "labS3"
        Me.StepThreeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepThreeLabel.Size = New System.Drawing.Size(217, 17)
        Me.StepThreeLabel.TabIndex = 22
        Me.StepThreeLabel.Text = "Snap tolerance:"
        '
        'OptionsGroupBox1
        '
        Me.OptionsGroupBox1.Controls.Add(Me.Label1)
        Me.OptionsGroupBox1.Controls.Add(Me.InsertRadio)
        Me.OptionsGroupBox1.Controls.Add(Me.VerticesRadio)
        Me.OptionsGroupBox1.Location = New System.Drawing.Point(6, 61)
        Me.OptionsGroupBox1.Name = "fraOptions1"
        Me.OptionsGroupBox1.Size = New System.Drawing.Size(276, 77)
        Me.OptionsGroupBox1.TabIndex = 37
        Me.OptionsGroupBox1.TabStop = False
        Me.OptionsGroupBox1.Text = "Vertices snap options:"
        '
        'InsertRadio
        '
        Me.InsertRadio.AutoSize = True
        Me.InsertRadio.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InsertRadio.Location = New System.Drawing.Point(134, 20)
        Me.InsertRadio.Name = "opInsert"
        Me.InsertRadio.Size = New System.Drawing.Size(117, 17)
        Me.InsertRadio.TabIndex = 2
        Me.InsertRadio.Text = "Insert new vertices"
        Me.InsertRadio.UseVisualStyleBackColor = True
        '
        'VerticesRadio
        '
        Me.VerticesRadio.AutoSize = True
        Me.VerticesRadio.Checked = True
        Me.VerticesRadio.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VerticesRadio.Location = New System.Drawing.Point(23, 19)
        Me.VerticesRadio.Name = "opVertices"
        Me.VerticesRadio.Size = New System.Drawing.Size(63, 17)
        Me.VerticesRadio.TabIndex = 1
        Me.VerticesRadio.TabStop = True
        Me.VerticesRadio.Text = "Vertices"
        Me.VerticesRadio.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 31)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Only if snap vertices is selected"
        '
        'SnapPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SnapPolygonsWizard"
        Me.Text = " Snap Polygons Wizard"
        Me.WizardControl.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.PerformLayout()
        Me.OptionsGroupBox1.ResumeLayout(False)
        Me.OptionsGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents StepTwoLabel As System.Windows.Forms.Label
    Public WithEvents StepZeroLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Public WithEvents StepThreeLabel As System.Windows.Forms.Label
    Public WithEvents StepOneLabel As System.Windows.Forms.Label
    Public WithEvents LayerComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents VertexEdgeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents EdgeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents VertexRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OptionsGroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents InsertRadio As System.Windows.Forms.RadioButton
    Friend WithEvents VerticesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
