<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    Public WithEvents picLogo As System.Windows.Forms.PictureBox 'the wizard's banner 
    'Added the above picture box to hold the graphic
    '--------------------------------------------------------------------
    '-- Standard Windows Form Designer Controls.
    Public WithEvents pnlHelp As System.Windows.Forms.Panel 'Panel holding the help information
    Public WithEvents labDescription As System.Windows.Forms.Label 'Help label for wizard page: holds the help text
    Public WithEvents labTitle As System.Windows.Forms.Label  'Help label for wizard page: holds the help title
    Public WithEvents pnlNav As System.Windows.Forms.Panel  'Panel for the navigation buttons.
    Public WithEvents cmdHelp As System.Windows.Forms.Button 'Help button
    Public WithEvents cmdCancel As System.Windows.Forms.Button 'Cancel button
    Public WithEvents cmdBack As System.Windows.Forms.Button 'Back page button
    Public WithEvents cmdNext As System.Windows.Forms.Button 'Next page button
    Public WithEvents cmdFinish As System.Windows.Forms.Button 'Finish button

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Wizard))
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.pnlHelp = New System.Windows.Forms.Panel
        Me.labDescription = New System.Windows.Forms.Label
        Me.labTitle = New System.Windows.Forms.Label
        Me.pnlNav = New System.Windows.Forms.Panel
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdFinish = New System.Windows.Forms.Button
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHelp.SuspendLayout()
        Me.pnlNav.SuspendLayout()
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.SystemColors.Control
        Me.picLogo.BackgroundImage = CType(resources.GetObject("picLogo.BackgroundImage"), System.Drawing.Image)
        Me.picLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLogo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picLogo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picLogo.Location = New System.Drawing.Point(0, 0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLogo.Size = New System.Drawing.Size(285, 50)
        Me.picLogo.TabIndex = 18
        Me.picLogo.TabStop = False
        '
        'pnlHelp
        '
        Me.pnlHelp.BackColor = System.Drawing.SystemColors.Info
        Me.pnlHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHelp.Controls.Add(Me.labDescription)
        Me.pnlHelp.Controls.Add(Me.labTitle)
        Me.pnlHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlHelp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlHelp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlHelp.Location = New System.Drawing.Point(290, 0)
        Me.pnlHelp.Name = "pnlHelp"
        Me.pnlHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlHelp.Size = New System.Drawing.Size(170, 250)
        Me.pnlHelp.TabIndex = 19
        Me.pnlHelp.TabStop = True
        '
        'labDescription
        '
        Me.labDescription.BackColor = System.Drawing.Color.Transparent
        Me.labDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.labDescription.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labDescription.Location = New System.Drawing.Point(8, 32)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDescription.Size = New System.Drawing.Size(154, 204)
        Me.labDescription.TabIndex = 24
        Me.labDescription.Text = "This Is The Help Description To Show What The User Needs To Do For This Step In Y" & _
            "our Wizard!"
        '
        'labTitle
        '
        Me.labTitle.BackColor = System.Drawing.Color.Transparent
        Me.labTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.labTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labTitle.Location = New System.Drawing.Point(3, 8)
        Me.labTitle.Name = "labTitle"
        Me.labTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labTitle.Size = New System.Drawing.Size(162, 17)
        Me.labTitle.TabIndex = 23
        Me.labTitle.Text = "This Is a Tip For Your User!"
        Me.labTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlNav
        '
        Me.pnlNav.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNav.Controls.Add(Me.cmdHelp)
        Me.pnlNav.Controls.Add(Me.cmdCancel)
        Me.pnlNav.Controls.Add(Me.cmdBack)
        Me.pnlNav.Controls.Add(Me.cmdNext)
        Me.pnlNav.Controls.Add(Me.cmdFinish)
        Me.pnlNav.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlNav.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNav.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlNav.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlNav.Location = New System.Drawing.Point(0, 255)
        Me.pnlNav.Name = "pnlNav"
        Me.pnlNav.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlNav.Size = New System.Drawing.Size(460, 35)
        Me.pnlNav.TabIndex = 20
        Me.pnlNav.TabStop = True
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(8, 7)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(73, 22)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Tag = "help_button"
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(150, 7)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Tag = "cancel_button"
        Me.cmdCancel.Text = "Cance&l"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdBack
        '
        Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBack.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBack.Location = New System.Drawing.Point(229, 7)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBack.Size = New System.Drawing.Size(73, 22)
        Me.cmdBack.TabIndex = 7
        Me.cmdBack.Tag = "previous_button"
        Me.cmdBack.Text = "< &Previous"
        Me.cmdBack.UseVisualStyleBackColor = False
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(303, 7)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(73, 22)
        Me.cmdNext.TabIndex = 6
        Me.cmdNext.Tag = "next_button"
        Me.cmdNext.Text = "&Next >"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'cmdFinish
        '
        Me.cmdFinish.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFinish.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFinish.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFinish.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFinish.Location = New System.Drawing.Point(380, 7)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFinish.Size = New System.Drawing.Size(73, 22)
        Me.cmdFinish.TabIndex = 5
        Me.cmdFinish.Tag = "finish_button"
        Me.cmdFinish.Text = "&Finish"
        Me.cmdFinish.UseVisualStyleBackColor = False
        '
        'Wizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.pnlNav)
        Me.Controls.Add(Me.pnlHelp)
        Me.Controls.Add(Me.picLogo)
        Me.MaximumSize = New System.Drawing.Size(680, 290)
        Me.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Name = "Wizard"
        Me.Size = New System.Drawing.Size(460, 290)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHelp.ResumeLayout(False)
        Me.pnlNav.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
