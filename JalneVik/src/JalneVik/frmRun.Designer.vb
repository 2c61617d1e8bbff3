Imports App

Namespace JalneVik
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRun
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
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.ProgressLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(12, 112)
        Me.ProgressBar.Name = ResourceLoader.ane(200150)
        Me.ProgressBar.Size = New System.Drawing.Size(272, 23)
        Me.ProgressBar.TabIndex = 2
        '
        'ProgressLabel
        '
        Me.ProgressLabel.Location = New System.Drawing.Point(12, 90)
        Me.ProgressLabel.Name = ResourceLoader.ane(200159)
        Me.ProgressLabel.Size = New System.Drawing.Size(272, 13)
        Me.ProgressLabel.TabIndex = 3
        Me.ProgressLabel.Text = ResourceLoader.ane(200182)
        Me.ProgressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Font = New System.Drawing.Font(ResourceLoader.ane(139952), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(12, 60)
        Me.DescriptionLabel.Name = ResourceLoader.ane(200199)
        Me.DescriptionLabel.Size = New System.Drawing.Size(272, 20)
        Me.DescriptionLabel.TabIndex = 4
        Me.DescriptionLabel.Text = ResourceLoader.ane(137946)
        Me.DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(115, 150)
        Me.CancelButton.Name = ResourceLoader.ane(137361)
        Me.CancelButton.Size = New System.Drawing.Size(76, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = ResourceLoader.ane(137380)
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'frmRun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(296, 186)
        Me.ControlBox = False
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.ProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(306, 222)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(306, 222)
        Me.Name = ResourceLoader.ane(200228)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = ResourceLoader.ane(200241)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
End Class
End Namespace
