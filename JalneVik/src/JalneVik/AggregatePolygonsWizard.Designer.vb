Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AggregatePolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AggregatePolygonsWizard))
        Me.PageWizard = New NorlaTro.Wizard()
        Me.FirstPage = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.ResultCaption = New System.Windows.Forms.Label()
        Me.LayerCaption = New System.Windows.Forms.Label()
        Me.SecondPage = New NorlaTro.WizardPage()
        Me.AreaTextBox = New System.Windows.Forms.TextBox()
        Me.AreaCaption = New System.Windows.Forms.Label()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.ToleranceTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PageWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'PageWizard
        '
        Me.PageWizard.Controls.Add(Me.FirstPage)
        Me.PageWizard.Controls.Add(Me.SecondPage)
        Me.PageWizard.HelpTitle = Global.Microsoft.VisualBasic.Chr(65)
        Me.PageWizard.Location = New System.Drawing.Point(12, 12)
        Me.PageWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.PageWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.PageWizard.Name = "PageWizard"
        Me.PageWizard.Pages.Add(Me.FirstPage)
        Me.PageWizard.Pages.Add(Me.SecondPage)
        Me.PageWizard.Size = New System.Drawing.Size(460, 290)
        Me.PageWizard.StartItemIndex = 0
        Me.PageWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.ResultCaption)
        Me.FirstPage.Controls.Add(Me.LayerCaption)
        Me.FirstPage.FinishEnabled = True
        Me.FirstPage.HelpText = "Variable"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "FirstPage"
        Me.FirstPage.NextEnabled = False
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
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'ResultCaption
        '
        Me.ResultCaption.BackColor = System.Drawing.SystemColors.Control
        Me.ResultCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultCaption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultCaption.Location = New System.Drawing.Point(15, 105)
        Me.ResultCaption.Name = "ResultCaption"
        Me.ResultCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultCaption.Size = New System.Drawing.Size(254, 17)
        Me.ResultCaption.TabIndex = 16
        Me.ResultCaption.Text = "Result:"
        Me.ResultCaption.Visible = False
        '
        'LayerCaption
        '
        Me.LayerCaption.BackColor = System.Drawing.SystemColors.Control
        Me.LayerCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerCaption.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerCaption.Location = New System.Drawing.Point(15, 25)
        Me.LayerCaption.Name = "LayerCaption"
        Me.LayerCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerCaption.Size = New System.Drawing.Size(209, 17)
        Me.LayerCaption.TabIndex = 15
        Me.LayerCaption.Text = "Select layer and result shapefile/Feature class:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.AreaTextBox)
        Me.SecondPage.Controls.Add(Me.AreaCaption)
        Me.SecondPage.Controls.Add(Me.UnitsLabel)
        Me.SecondPage.Controls.Add(Me.ToleranceTextBox)
        Me.SecondPage.Controls.Add(Me.Label3)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = "Variable"
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "SecondPage"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'AreaTextBox
        '
        Me.AreaTextBox.Location = New System.Drawing.Point(18, 134)
        Me.AreaTextBox.Name = "AreaTextBox"
        Me.AreaTextBox.Size = New System.Drawing.Size(150, 20)
        Me.AreaTextBox.TabIndex = 30
        Me.AreaTextBox.Text = "0"
        '
        'AreaCaption
        '
        Me.AreaCaption.AutoSize = True
        Me.AreaCaption.Location = New System.Drawing.Point(15, 108)
        Me.AreaCaption.Name = "AreaCaption"
        Me.AreaCaption.Size = New System.Drawing.Size(247, 13)
        Me.AreaCaption.TabIndex = 29
        Me.AreaCaption.Text = "Allow Holes up to area (in map units squared):"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(180, 60)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(52, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = "0.00 dd"
        '
        'ToleranceTextBox
        '
        Me.ToleranceTextBox.Location = New System.Drawing.Point(18, 56)
        Me.ToleranceTextBox.Name = "ToleranceTextBox"
        Me.ToleranceTextBox.Size = New System.Drawing.Size(150, 20)
        Me.ToleranceTextBox.TabIndex = 27
        Me.ToleranceTextBox.Text = "0"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(217, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Search distance (feature extent minimum):"
        '
        'AggregatePolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.PageWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "AggregatePolygonsWizard"
        Me.Text = "Aggregate Polygons"
        Me.PageWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PageWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents ResultCaption As System.Windows.Forms.Label
    Public WithEvents LayerCaption As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ToleranceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AreaCaption As System.Windows.Forms.Label
    Friend WithEvents AreaTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
