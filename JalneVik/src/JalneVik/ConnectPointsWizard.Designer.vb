Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectPointsWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnectPointsWizard))
        Me.WizardControl = New NorlaTro.Wizard
        Me.ConnectPage = New NorlaTro.WizardPage
        Me.NumPointsTextBox = New System.Windows.Forms.TextBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.CutOffTextBox = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.DuplicatesCheckBox = New System.Windows.Forms.CheckBox
        Me.WizardControl.SuspendLayout()
        Me.ConnectPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.ConnectPage)
        Me.WizardControl.HelpTitle = "CONNEXION DES POINTS"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "WizardControl"
        Me.WizardControl.Pages.Add(Me.ConnectPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'ConnectPage
        '
        Me.ConnectPage.BackEnabled = True
        Me.ConnectPage.Controls.Add(Me.DuplicatesCheckBox)
        Me.ConnectPage.Controls.Add(Me.NumPointsTextBox)
        Me.ConnectPage.Controls.Add(Me.labS3)
        Me.ConnectPage.Controls.Add(Me.UnitsLabel)
        Me.ConnectPage.Controls.Add(Me.CutOffTextBox)
        Me.ConnectPage.Controls.Add(Me.labS2)
        Me.ConnectPage.Controls.Add(Me.cmdResultShape)
        Me.ConnectPage.Controls.Add(Me.txtResult)
        Me.ConnectPage.Controls.Add(Me.cmbLay)
        Me.ConnectPage.Controls.Add(Me.labS1)
        Me.ConnectPage.Controls.Add(Me.labS0)
        Me.ConnectPage.FinishEnabled = True
        Me.ConnectPage.HelpText = App.ResourceLoader.GetString(205514)
        Me.ConnectPage.Location = New System.Drawing.Point(0, 50)
        Me.ConnectPage.Name = "ConnectPage"
        Me.ConnectPage.NextEnabled = False
        Me.ConnectPage.Size = New System.Drawing.Size(285, 200)
        Me.ConnectPage.TabIndex = 21
        Me.ConnectPage.TabStop = False
        '
        'NumPointsTextBox
        '
        Me.NumPointsTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NumPointsTextBox.Location = New System.Drawing.Point(234, 149)
        Me.NumPointsTextBox.Name = "NumPointsTextBox"
        Me.NumPointsTextBox.Size = New System.Drawing.Size(35, 20)
        Me.NumPointsTextBox.TabIndex = 33
        Me.NumPointsTextBox.Text = "1"
        Me.NumPointsTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumPointsTextBox.Visible = False
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 152)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(223, 19)
        Me.labS3.TabIndex = 32
        Me.labS3.Text = "Nombre maximum de points à traiter : "
        Me.labS3.Visible = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(166, 123)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 31
        Me.UnitsLabel.Text = "Units"
        Me.UnitsLabel.Visible = False
        '
        'CutOffTextBox
        '
        Me.CutOffTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.CutOffTextBox.Location = New System.Drawing.Point(18, 120)
        Me.CutOffTextBox.Name = "CutOffTextBox"
        Me.CutOffTextBox.Size = New System.Drawing.Size(142, 20)
        Me.CutOffTextBox.TabIndex = 30
        Me.CutOffTextBox.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 100)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(217, 17)
        Me.labS2.TabIndex = 29
        Me.labS2.Text = "Saisir la distance maximum de recherche  : "
        Me.labS2.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 77)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 77)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 31)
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
        Me.labS1.Location = New System.Drawing.Point(15, 57)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Se:lectionner la couche en entrée"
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
        Me.labS0.Text = "Saisir la couche de sortie : "
        '
        'DuplicatesCheckBox
        '
        Me.DuplicatesCheckBox.AutoSize = True
        Me.DuplicatesCheckBox.Location = New System.Drawing.Point(18, 175)
        Me.DuplicatesCheckBox.Name = "DuplicatesCheckBox"
        Me.DuplicatesCheckBox.Size = New System.Drawing.Size(118, 17)
        Me.DuplicatesCheckBox.TabIndex = 34
        Me.DuplicatesCheckBox.Text = "Traiter les doublons"
        Me.DuplicatesCheckBox.UseVisualStyleBackColor = True
        Me.DuplicatesCheckBox.Visible = False
        '
        'ConnectPointsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ConnectPointsWizard"
        Me.Text = "ConnectPointsWizard"
        Me.WizardControl.ResumeLayout(False)
        Me.ConnectPage.ResumeLayout(False)
        Me.ConnectPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents ConnectPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents CutOffTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents NumPointsTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
    Friend WithEvents DuplicatesCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
