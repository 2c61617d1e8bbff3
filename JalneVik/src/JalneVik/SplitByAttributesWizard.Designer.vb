Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SplitByAttributesWizard
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer


    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplitByAttributesWizard))
        Me._wizardControl2 = New NorlaTro.Wizard()
        Me._wizardPage2 = New NorlaTro.WizardPage()
        Me._fieldLabel2 = New System.Windows.Forms.Label()
        Me._prefixLabel2 = New System.Windows.Forms.Label()
        Me._prefixTextBox2 = New System.Windows.Forms.TextBox()
        Me._fieldComboBox2 = New System.Windows.Forms.ComboBox()
        Me._loadCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.labS2 = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me._wizardControl2.SuspendLayout()
        Me._wizardPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_wizardControl2
        '
        Me._wizardControl2.Controls.Add(Me._wizardPage2)
        Me._wizardControl2.HelpTitle = "Help"
        Me._wizardControl2.Location = New System.Drawing.Point(12, 12)
        Me._wizardControl2.MaximumSize = New System.Drawing.Size(460, 290)
        Me._wizardControl2.MinimumSize = New System.Drawing.Size(460, 290)
        Me._wizardControl2.Name = "Wizard1"
        Me._wizardControl2.Pages.Add(Me._wizardPage2)
        Me._wizardControl2.Size = New System.Drawing.Size(460, 290)
        Me._wizardControl2.StartItemIndex = 0
        Me._wizardControl2.TabIndex = 0
        '
        '_wizardPage2
        '
        Me._wizardPage2.BackEnabled = True
        Me._wizardPage2.Controls.Add(Me._fieldComboBox2)
        Me._wizardPage2.Controls.Add(Me._prefixTextBox2)
        Me._wizardPage2.Controls.Add(Me._fieldLabel2)
        Me._wizardPage2.Controls.Add(Me._prefixLabel2)
        Me._wizardPage2.Controls.Add(Me._loadCheckBox2)
        Me._wizardPage2.Controls.Add(Me.labS2)
        Me._wizardPage2.Controls.Add(Me.cmdResultShape)
        Me._wizardPage2.Controls.Add(Me.txtResult)
        Me._wizardPage2.Controls.Add(Me.cmbLay)
        Me._wizardPage2.Controls.Add(Me.labS1)
        Me._wizardPage2.Controls.Add(Me.labS0)
        Me._wizardPage2.FinishEnabled = False
        Me._wizardPage2.HelpText = "You can create a set of features from a layer, based on its attributes."
        Me._wizardPage2.Location = New System.Drawing.Point(0, 50)
        Me._wizardPage2.Name = "WizardPage1"
        Me._wizardPage2.NextEnabled = False
        Me._wizardPage2.Size = New System.Drawing.Size(285, 200)
        Me._wizardPage2.TabIndex = 21
        Me._wizardPage2.TabStop = False
        '
        '_fieldLabel2
        '
        Me._fieldLabel2.AutoSize = True
        Me._fieldLabel2.Location = New System.Drawing.Point(101, 79)
        Me._fieldLabel2.Name = "labS3"
        Me._fieldLabel2.Size = New System.Drawing.Size(58, 13)
        Me._fieldLabel2.TabIndex = 30
        Me._fieldLabel2.Text = "Outcompue"
        Me._fieldLabel2.Visible = False
        '
        '_prefixLabel2
        '
        Me._prefixLabel2.AutoSize = True
        Me._prefixLabel2.Location = New System.Drawing.Point(12, 79)
        Me._prefixLabel2.Name = "labS4"
        Me._prefixLabel2.Size = New System.Drawing.Size(33, 13)
        Me._prefixLabel2.TabIndex = 29
        Me._prefixLabel2.Text = "Prefix"
        Me._prefixLabel2.Visible = False
        '
        '_prefixTextBox2
        '
        Me._prefixTextBox2.Location = New System.Drawing.Point(15, 95)
        Me._prefixTextBox2.Name = "txtPrefix"
        Me._prefixTextBox2.Size = New System.Drawing.Size(80, 20)
        Me._prefixTextBox2.TabIndex = 28
        Me._prefixTextBox2.Visible = False
        '
        '_fieldComboBox2
        '
        Me._fieldComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._fieldComboBox2.FormattingEnabled = True
        Me._fieldComboBox2.Location = New System.Drawing.Point(104, 95)
        Me._fieldComboBox2.Name = "lstFields"
        Me._fieldComboBox2.Size = New System.Drawing.Size(162, 21)
        Me._fieldComboBox2.TabIndex = 27
        Me._fieldComboBox2.Visible = False
        '
        '_loadCheckBox2
        '
        Me._loadCheckBox2.AutoSize = True
        Me._loadCheckBox2.Location = New System.Drawing.Point(15, 177)
        Me._loadCheckBox2.Name = "chkLoad"
        Me._loadCheckBox2.Size = New System.Drawing.Size(218, 17)
        Me._loadCheckBox2.TabIndex = 21
        Me._loadCheckBox2.Text = "Add Layers to the current MXD"
        Me._loadCheckBox2.UseVisualStyleBackColor = True
        Me._loadCheckBox2.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(12, 124)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 20
        Me.labS2.Text = "Please, select the Output Shapefile"
        Me.labS2.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(241, 143)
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
        Me.txtResult.Location = New System.Drawing.Point(13, 144)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 32)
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
        Me.labS1.Location = New System.Drawing.Point(12, 62)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Please, select the Attribute Field"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 12)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(254, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Please, select the layer to be split"
        '
        'SplitByAttributesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me._wizardControl2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SplitByAttributesWizard"
        Me.Text = "Split By Attributes Wizard"
        Me._wizardControl2.ResumeLayout(False)
        Me._wizardPage2.ResumeLayout(False)
        Me._wizardPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _wizardControl2 As NorlaTro.Wizard
    Friend WithEvents _wizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents _loadCheckBox2 As System.Windows.Forms.CheckBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents _prefixTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents _fieldComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents _prefixLabel2 As System.Windows.Forms.Label
    Friend WithEvents _fieldLabel2 As System.Windows.Forms.Label
End Class
End Namespace
