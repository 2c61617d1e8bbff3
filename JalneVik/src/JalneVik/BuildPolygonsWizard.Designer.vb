Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildPolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form обязательно переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BuildPolygonsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.PointsPage = New NorlaTro.WizardPage
        Me.labPntLayer = New System.Windows.Forms.Label
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me._chkPoints = New System.Windows.Forms.CheckBox
        Me._labS3 = New System.Windows.Forms.Label
        Me._chkClean = New System.Windows.Forms.CheckBox
        Me._lblFuzzyUnits = New System.Windows.Forms.Label
        Me._btnFuzzyReset = New System.Windows.Forms.Button
        Me._txtFuzzy = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.PointsPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.Controls.Add(Me.PointsPage)
        Me.MainWizard.HelpTitle = Global.Microsoft.VisualBasic.ChrW(1059) & Global.Microsoft.VisualBasic.ChrW(1089) & Global.Microsoft.VisualBasic.ChrW(1083) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1074) & Global.Microsoft.VisualBasic.ChrW(1085) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1077)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Pages.Add(Me.PointsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = False
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.cmbLay)
        Me.ResultPage.Controls.Add(Me.labS1)
        Me.ResultPage.Controls.Add(Me.labS0)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = Global.Microsoft.VisualBasic.ChrW(1042) & Global.Microsoft.VisualBasic.ChrW(1074) & Global.Microsoft.VisualBasic.ChrW(1077) & Global.Microsoft.VisualBasic.ChrW(1076) & Global.Microsoft.VisualBasic.ChrW(1080) & Global.Microsoft.VisualBasic.ChrW(1090) & Global.Microsoft.VisualBasic.ChrW(1077) & " " & Global.Microsoft.VisualBasic.ChrW(1085) & Global.Microsoft.VisualBasic.ChrW(1072) & Global.Microsoft.VisualBasic.ChrW(1079) & Global.Microsoft.VisualBasic.ChrW(1074) & Global.Microsoft.VisualBasic.ChrW(1072) & Global.Microsoft.VisualBasic.ChrW(1085) & Global.Microsoft.VisualBasic.ChrW(1080) & Global.Microsoft.VisualBasic.ChrW(1077) & " " & Global.Microsoft.VisualBasic.ChrW(1089) & Global.Microsoft.VisualBasic.ChrW(1083) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1077) & Global.Microsoft.VisualBasic.ChrW(1074) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1075) & Global.Microsoft.VisualBasic.ChrW(1086) & " " & Global.Microsoft.VisualBasic.ChrW(1089) & Global.Microsoft.VisualBasic.ChrW(1083) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1103) & " (" & Global.Microsoft.VisualBasic.ChrW(1083) & Global.Microsoft.VisualBasic.ChrW(1080) & Global.Microsoft.VisualBasic.ChrW(1085) & Global.Microsoft.VisualBasic.ChrW(1080) & Global.Microsoft.VisualBasic.ChrW(1080) & "; " & Global.Microsoft.VisualBasic.ChrW(1074) & Global.Microsoft.VisualBasic.ChrW(1074) & Global.Microsoft.VisualBasic.ChrW(1077) & Global.Microsoft.VisualBasic.ChrW(1076) & Global.Microsoft.VisualBasic.ChrW(1080) & Global.Microsoft.VisualBasic.ChrW(1090) & Global.Microsoft.VisualBasic.ChrW(1077) & " " & Global.Microsoft.VisualBasic.ChrW(1080) & Global.Microsoft.VisualBasic.ChrW(1084) & Global.Microsoft.VisualBasic.ChrW(1103) & " " & Global.Microsoft.VisualBasic.ChrW(1074) & Global.Microsoft.VisualBasic.ChrW(1099) & Global.Microsoft.VisualBasic.ChrW(1093) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1076) & Global.Microsoft.VisualBasic.ChrW(1085) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1075) & Global.Microsoft.VisualBasic.ChrW(1086) & " " & Global.Microsoft.VisualBasic.ChrW(1089) & Global.Microsoft.VisualBasic.ChrW(1083) & Global.Microsoft.VisualBasic.ChrW(1086) & Global.Microsoft.VisualBasic.ChrW(1103) & ")"
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "WizardPage1"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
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
        Me.labS1.Text = "Результирующий слой"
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
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Исходный слой линий"
        '
        'PointsPage
        '
        Me.PointsPage.BackEnabled = True
        Me.PointsPage.Controls.Add(Me._chkClean)
        Me.PointsPage.Controls.Add(Me._lblFuzzyUnits)
        Me.PointsPage.Controls.Add(Me._btnFuzzyReset)
        Me.PointsPage.Controls.Add(Me._txtFuzzy)
        Me.PointsPage.Controls.Add(Me.labS2)
        Me.PointsPage.Controls.Add(Me._labS3)
        Me.PointsPage.Controls.Add(Me.labPntLayer)
        Me.PointsPage.Controls.Add(Me.cmbLay1)
        Me.PointsPage.Controls.Add(Me._chkPoints)
        Me.PointsPage.FinishEnabled = True
        Me.PointsPage.HelpText = "Задайте дополнительные параметры, определяющие процесс построения полигонов."
        Me.PointsPage.Location = New System.Drawing.Point(0, 50)
        Me.PointsPage.Name = "WizardPage2"
        Me.PointsPage.NextEnabled = False
        Me.PointsPage.Size = New System.Drawing.Size(285, 200)
        Me.PointsPage.TabIndex = 22
        Me.PointsPage.TabStop = False
        '
        'labPntLayer
        '
        Me.labPntLayer.BackColor = System.Drawing.SystemColors.Control
        Me.labPntLayer.Cursor = System.Windows.Forms.Cursors.Default
        Me.labPntLayer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labPntLayer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labPntLayer.Location = New System.Drawing.Point(15, 132)
        Me.labPntLayer.Name = "labPntLayer"
        Me.labPntLayer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labPntLayer.Size = New System.Drawing.Size(254, 17)
        Me.labPntLayer.TabIndex = 42
        Me.labPntLayer.Text = "Слой точки подвеса"
        Me.labPntLayer.Visible = False
        '
        'cmbLay1
        '
        Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay1.Location = New System.Drawing.Point(18, 152)
        Me.cmbLay1.Name = "cmbLay1"
        Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay1.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay1.TabIndex = 41
        Me.cmbLay1.Visible = False
        '
        '_chkPoints
        '
        Me._chkPoints.AutoSize = True
        Me._chkPoints.Location = New System.Drawing.Point(37, 112)
        Me._chkPoints.Name = "chkPoints"
        Me._chkPoints.Size = New System.Drawing.Size(101, 17)
        Me._chkPoints.TabIndex = 40
        Me._chkPoints.Text = "Включать точки"
        Me._chkPoints.UseVisualStyleBackColor = True
        '
        '_labS3
        '
        Me._labS3.AutoSize = True
        Me._labS3.Location = New System.Drawing.Point(15, 113)
        Me._labS3.Name = "LabS3"
        Me._labS3.Size = New System.Drawing.Size(16, 13)
        Me._labS3.TabIndex = 43
        Me._labS3.Text = "..."
        '
        '_chkClean
        '
        Me._chkClean.AutoSize = True
        Me._chkClean.Location = New System.Drawing.Point(11, 75)
        Me._chkClean.Name = "chkClean"
        Me._chkClean.Size = New System.Drawing.Size(268, 17)
        Me._chkClean.TabIndex = 48
        Me._chkClean.Text = "Автоматически перестраивать полигоны"
        Me._chkClean.UseVisualStyleBackColor = True
        '
        '_lblFuzzyUnits
        '
        Me._lblFuzzyUnits.AutoSize = True
        Me._lblFuzzyUnits.Location = New System.Drawing.Point(124, 41)
        Me._lblFuzzyUnits.Name = "lblFuzzyUnits"
        Me._lblFuzzyUnits.Size = New System.Drawing.Size(33, 13)
        Me._lblFuzzyUnits.TabIndex = 47
        Me._lblFuzzyUnits.Text = "Label"
        '
        '_btnFuzzyReset
        '
        Me._btnFuzzyReset.Location = New System.Drawing.Point(206, 38)
        Me._btnFuzzyReset.Name = "btnFuzzyReset"
        Me._btnFuzzyReset.Size = New System.Drawing.Size(63, 20)
        Me._btnFuzzyReset.TabIndex = 46
        Me._btnFuzzyReset.Text = "Авто"
        Me._btnFuzzyReset.UseVisualStyleBackColor = True
        '
        '_txtFuzzy
        '
        Me._txtFuzzy.Location = New System.Drawing.Point(18, 38)
        Me._txtFuzzy.Name = "txtFuzzy"
        Me._txtFuzzy.Size = New System.Drawing.Size(100, 20)
        Me._txtFuzzy.TabIndex = 45
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 16)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(187, 17)
        Me.labS2.TabIndex = 44
        Me.labS2.Text = "Допуск на обрыв"
        '
        'BuildPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "BuildPolygonsWizard"
        Me.Text = "Построение полигонов"
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.PointsPage.ResumeLayout(False)
        Me.PointsPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents PointsPage As NorlaTro.WizardPage
    Public WithEvents labPntLayer As System.Windows.Forms.Label
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents _chkPoints As System.Windows.Forms.CheckBox
    Friend WithEvents _chkClean As System.Windows.Forms.CheckBox
    Friend WithEvents _lblFuzzyUnits As System.Windows.Forms.Label
    Friend WithEvents _btnFuzzyReset As System.Windows.Forms.Button
    Friend WithEvents _txtFuzzy As System.Windows.Forms.TextBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents _labS3 As System.Windows.Forms.Label

End Class
End Namespace
