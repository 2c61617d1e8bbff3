Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitByLocationWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplitByLocationWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.labS1 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me._lblUnits = New System.Windows.Forms.Label
        Me._txtFuzzy = New System.Windows.Forms.TextBox
        Me._labField = New System.Windows.Forms.Label
        Me._labPrefix = New System.Windows.Forms.Label
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.labS2 = New System.Windows.Forms.Label
        Me._chkLoad = New System.Windows.Forms.CheckBox
        Me._txtPrefix = New System.Windows.Forms.TextBox
        Me._lstFields = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "ET Geowizards"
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
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "Select the layer that you want to split and enter a name for the result shapefile" & _
            " that will be used."
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(12, 102)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 20
        Me.labS1.Text = "Type output Shapefile with complete path"
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(241, 121)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 122)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 51)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 31)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(254, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Layer to be split"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me._lblUnits)
        Me.WizardPage2.Controls.Add(Me._txtFuzzy)
        Me.WizardPage2.Controls.Add(Me._labField)
        Me.WizardPage2.Controls.Add(Me._labPrefix)
        Me.WizardPage2.Controls.Add(Me.cmbLay1)
        Me.WizardPage2.Controls.Add(Me.labS4)
        Me.WizardPage2.Controls.Add(Me.labS2)
        Me.WizardPage2.Controls.Add(Me._chkLoad)
        Me.WizardPage2.Controls.Add(Me._txtPrefix)
        Me.WizardPage2.Controls.Add(Me._lstFields)
        Me.WizardPage2.Controls.Add(Me.labS3)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = "Choose the polygon layer to use for defining the workspace, the field within this" & _
            " layer to be used for splitting the layer and a prefix to be used for result shap" & _
            "efiles. Check the ""Open result layer"" if you want to open them in ArcMap."
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        '_lblUnits
        '
        Me._lblUnits.AutoSize = True
        Me._lblUnits.Location = New System.Drawing.Point(162, 149)
        Me._lblUnits.Name = "labS1lbl"
        Me._lblUnits.Size = New System.Drawing.Size(33, 13)
        Me._lblUnits.TabIndex = 39
        Me._lblUnits.Text = "Units"
        Me._lblUnits.Visible = False
        '
        '_txtFuzzy
        '
        Me._txtFuzzy.Location = New System.Drawing.Point(15, 146)
        Me._txtFuzzy.Name = "txtDistance"
        Me._txtFuzzy.Size = New System.Drawing.Size(141, 20)
        Me._txtFuzzy.TabIndex = 38
        Me._txtFuzzy.Visible = False
        '
        '_labField
        '
        Me._labField.AutoSize = True
        Me._labField.Location = New System.Drawing.Point(98, 80)
        Me._labField.Name = "labS0lbl"
        Me._labField.Size = New System.Drawing.Size(58, 13)
        Me._labField.TabIndex = 37
        Me._labField.Text = "Search in:"
        Me._labField.Visible = False
        '
        '_labPrefix
        '
        Me._labPrefix.AutoSize = True
        Me._labPrefix.Location = New System.Drawing.Point(15, 80)
        Me._labPrefix.Name = "labS2lbl"
        Me._labPrefix.Size = New System.Drawing.Size(33, 13)
        Me._labPrefix.TabIndex = 36
        Me._labPrefix.Text = "Layer"
        Me._labPrefix.Visible = False
        '
        'cmbLay1
        '
        Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay1.Location = New System.Drawing.Point(15, 33)
        Me.cmbLay1.Name = "cmbLayerFeatureswithSch"
        Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay1.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay1.TabIndex = 35
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(12, 125)
        Me.labS4.Name = "labS3"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(148, 17)
        Me.labS4.TabIndex = 34
        Me.labS4.Text = "FuzzyTolerance"
        Me.labS4.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(12, 15)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 33
        Me.labS2.Text = "Layer to be used for splitting"
        '
        '_chkLoad
        '
        Me._chkLoad.AutoSize = True
        Me._chkLoad.Location = New System.Drawing.Point(15, 172)
        Me._chkLoad.Name = "chkLoad"
        Me._chkLoad.Size = New System.Drawing.Size(218, 17)
        Me._chkLoad.TabIndex = 32
        Me._chkLoad.Text = "Open result layers in ArcMap"
        Me._chkLoad.UseVisualStyleBackColor = True
        Me._chkLoad.Visible = False
        '
        '_txtPrefix
        '
        Me._txtPrefix.Location = New System.Drawing.Point(15, 98)
        Me._txtPrefix.Name = "txtKey"
        Me._txtPrefix.Size = New System.Drawing.Size(80, 20)
        Me._txtPrefix.TabIndex = 31
        Me._txtPrefix.Visible = False
        '
        '_lstFields
        '
        Me._lstFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._lstFields.FormattingEnabled = True
        Me._lstFields.Location = New System.Drawing.Point(101, 98)
        Me._lstFields.Name = "cmbField"
        Me._lstFields.Size = New System.Drawing.Size(165, 21)
        Me._lstFields.TabIndex = 30
        Me._lstFields.Visible = False
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(12, 63)
        Me.labS3.Name = "labS1Basis"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(254, 17)
        Me.labS3.TabIndex = 29
        Me.labS3.Text = "Field to be used for result layer naming"
        Me.labS3.Visible = False
        '
        'SplitByLocationWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmSplitByLocation"
        Me.Text = "Split by Location Wizard"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Friend WithEvents _txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents _lstFields As System.Windows.Forms.ComboBox
    Public WithEvents labS3 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents _chkLoad As System.Windows.Forms.CheckBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents _labField As System.Windows.Forms.Label
    Friend WithEvents _labPrefix As System.Windows.Forms.Label
    Friend WithEvents _txtFuzzy As System.Windows.Forms.TextBox
    Friend WithEvents _lblUnits As System.Windows.Forms.Label
End Class
End Namespace
