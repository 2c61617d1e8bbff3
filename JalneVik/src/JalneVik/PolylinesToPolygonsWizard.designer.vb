Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PolylinesToPolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PolylinesToPolygonsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.ResultLabel = New System.Windows.Forms.Label
        Me.LayerLabel = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.ForceCheckBox = New System.Windows.Forms.CheckBox
        Me.ChainCheckBox = New System.Windows.Forms.CheckBox
        Me.SpatialReferenceLabel = New System.Windows.Forms.Label
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = "Polylines To Polygons Wizard"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.LayerComboBox)
        Me.LayerPage.Controls.Add(Me.ResultLabel)
        Me.LayerPage.Controls.Add(Me.LayerLabel)
        Me.LayerPage.FinishEnabled = True
        Me.LayerPage.HelpText = "Select parameters."
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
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
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(15, 60)
        Me.LayerComboBox.Name = "cmbLay"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(254, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 105)
        Me.ResultLabel.Name = "labS1"
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 16
        Me.ResultLabel.Text = "Output Shape File          "
        Me.ResultLabel.Visible = False
        '
        'LayerLabel
        '
        Me.LayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerLabel.Name = "labS0"
        Me.LayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerLabel.Size = New System.Drawing.Size(209, 17)
        Me.LayerLabel.TabIndex = 15
        Me.LayerLabel.Text = "Input Polyline Shape File"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.ForceCheckBox)
        Me.OptionsPage.Controls.Add(Me.ChainCheckBox)
        Me.OptionsPage.Controls.Add(Me.SpatialReferenceLabel)
        Me.OptionsPage.Controls.Add(Me.ToleranceTextBox)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = "Select parameters."
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'ForceCheckBox
        '
        Me.ForceCheckBox.AutoSize = True
        Me.ForceCheckBox.Location = New System.Drawing.Point(18, 72)
        Me.ForceCheckBox.Name = "chkForce"
        Me.ForceCheckBox.Size = New System.Drawing.Size(90, 17)
        Me.ForceCheckBox.TabIndex = 30
        Me.ForceCheckBox.Text = "Force closure"
        Me.ForceCheckBox.UseVisualStyleBackColor = True
        '
        'ChainCheckBox
        '
        Me.ChainCheckBox.AutoSize = True
        Me.ChainCheckBox.Location = New System.Drawing.Point(18, 30)
        Me.ChainCheckBox.Name = "chkChain"
        Me.ChainCheckBox.Size = New System.Drawing.Size(154, 17)
        Me.ChainCheckBox.TabIndex = 29
        Me.ChainCheckBox.Text = "Weed out extraneous arcs"
        Me.ChainCheckBox.UseVisualStyleBackColor = True
        '
        'SpatialReferenceLabel
        '
        Me.SpatialReferenceLabel.AutoSize = True
        Me.SpatialReferenceLabel.Location = New System.Drawing.Point(185, 109)
        Me.SpatialReferenceLabel.Name = "labUnits"
        Me.SpatialReferenceLabel.Size = New System.Drawing.Size(52, 13)
        Me.SpatialReferenceLabel.TabIndex = 28
        Me.SpatialReferenceLabel.Text = "XX units"
        Me.SpatialReferenceLabel.Visible = False
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(18, 106)
        Me.ToleranceTextBox.Name = "txtTolerance"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(150, 20)
        Me.ToleranceTextBox.TabIndex = 27
        Me.ToleranceTextBox.Text = "0.00"
        Me.ToleranceTextBox.Visible = False
        '
        'PolylinesToPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PolylinesToPolygonsWizard"
        Me.Text = "Polylines To Polygons Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
    Public WithEvents LayerLabel As System.Windows.Forms.Label
    Friend WithEvents SpatialReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ChainCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ForceCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
