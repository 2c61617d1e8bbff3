Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardForm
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PicLogo = New System.Windows.Forms.PictureBox With {.Image = ImageResources.ETlogo, .SizeMode = PictureBoxSizeMode.Zoom, .Location = New Point(5, 5), .Size = New Size(190, 50)}
        Me.BtnAbout = New System.Windows.Forms.Button With {.Text = "?", .Location = New Point(5, 60), .Size = New Size(24, 24)}
        Me.BtnSettings = New System.Windows.Forms.Button With {.Image = ImageResources.Key, .Location = New Point(31, 60), .Size = New Size(24, 24)}
        Me.BtnLog = New System.Windows.Forms.Button With {.Image = ImageResources.frame1, .Location = New Point(57, 60), .Size = New Size(24, 24)}
        Me.BtnExpand = New System.Windows.Forms.Button With {.Image = ImageResources.arrows_open, .Location = New Point(171, 60), .Size = New Size(24, 24)}
        Me.BtnRegister = New System.Windows.Forms.Button With {.Location = New Point(5, 88), .Size = New Size(94, 24)}
        Me.BtnRequest = New System.Windows.Forms.Button With {.Location = New Point(101, 88), .Size = New Size(94, 24)}
        Me.PnlWizards = New System.Windows.Forms.Panel With {.Location = New Point(5, 116), .Size = New Size(190, 290), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left, .BorderStyle = BorderStyle.FixedSingle}
        Me.WizName = New System.Windows.Forms.DataGridViewTextBoxColumn With {.ReadOnly = True, .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill}
        Me.WizRun = New System.Windows.Forms.DataGridViewImageColumn With {.Width = 24}
        Me.DgvWizards = New System.Windows.Forms.DataGridView With {.AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .RowHeadersVisible = False, .ColumnHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .BackgroundColor = SystemColors.Window, .Size = New Size(0, 0)}
        Me.DgvWizards.Columns.AddRange(New DataGridViewColumn() {Me.WizName, Me.WizRun})
        Me.BndPoints = New Button With {.Name = "BndPoints", .Text = "Points"}
        Me.BndConvert = New Button With {.Name = "BndConvert", .Text = "Convert"}
        Me.BndPolygons = New Button With {.Name = "BndPolygons", .Text = "Polygons"}
        Me.BndPolylines = New Button With {.Name = "BndPolylines", .Text = "Polylines"}
        Me.BndAllocation = New Button With {.Name = "BndAllocation", .Text = "Allocation"}
        Me.BndGeoproc = New Button With {.Name = "BndGeoproc", .Text = "Geoprocessing"}
        Me.BndSampling = New Button With {.Name = "BndSampling", .Text = "Sampling"}
        Me.BndFields = New Button With {.Name = "BndFields", .Text = "Fields"}
        Me.BndLinRef = New Button With {.Name = "BndLinRef", .Text = "Linear referencing"}
        Me.BndSurface = New Button With {.Name = "BndSurface", .Text = "Surface"}
        Me.BndBasic = New Button With {.Name = "BndBasic", .Text = "Basic"}
        Me.BndMisc = New Button With {.Name = "BndMisc", .Text = "Miscellaneous"}
        Me.BndInout = New Button With {.Name = "BndInout", .Text = "Import/Export"}
        Me.PnlWizards.Controls.Add(Me.DgvWizards)
        For Each b In New Button() {BndInout, BndMisc, BndBasic, BndSurface, BndLinRef, BndFields, BndSampling, BndGeoproc, BndAllocation, BndPolylines, BndPolygons, BndConvert, BndPoints}
            b.Dock = DockStyle.Top : b.Height = 22 : b.TextAlign = ContentAlignment.MiddleLeft : b.ImageAlign = ContentAlignment.MiddleRight
            Me.PnlWizards.Controls.Add(b)
        Next
        Me.BtnGo = New System.Windows.Forms.Button With {.Image = ImageResources.Run, .Dock = DockStyle.Fill}
        Me.GrpGo = New System.Windows.Forms.GroupBox With {.Location = New Point(5, 408), .Size = New Size(190, 45), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
        Me.GrpGo.Controls.Add(Me.BtnGo)
        Me.HelpBrowser = New System.Windows.Forms.WebBrowser With {.Dock = DockStyle.Fill}
        Me.PnlHelp = New System.Windows.Forms.Panel With {.Dock = DockStyle.Fill}
        Me.PnlHelp.Controls.Add(Me.HelpBrowser)
        Me.GrpHelp = New System.Windows.Forms.GroupBox With {.Location = New Point(200, 5), .Size = New Size(300, 448), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Me.GrpHelp.Controls.Add(Me.PnlHelp)
        Me.ClientSize = New Size(505, 458)
        Me.Controls.AddRange(New Control() {Me.PicLogo, Me.BtnAbout, Me.BtnSettings, Me.BtnLog, Me.BtnExpand, Me.BtnRegister, Me.BtnRequest, Me.PnlWizards, Me.GrpGo, Me.GrpHelp})
        Me.StartPosition = FormStartPosition.Manual
    End Sub

    Friend WithEvents BtnSettings As System.Windows.Forms.Button
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents BtnLog As System.Windows.Forms.Button
    Friend WithEvents HelpBrowser As System.Windows.Forms.WebBrowser
    Public WithEvents PicLogo As System.Windows.Forms.PictureBox
    Friend WithEvents PnlWizards As System.Windows.Forms.Panel
    Friend WithEvents BndPoints As System.Windows.Forms.Button
    Friend WithEvents BndConvert As System.Windows.Forms.Button
    Friend WithEvents BndPolygons As System.Windows.Forms.Button
    Friend WithEvents BndPolylines As System.Windows.Forms.Button
    Friend WithEvents DgvWizards As System.Windows.Forms.DataGridView
    Friend WithEvents GrpGo As System.Windows.Forms.GroupBox
    Friend WithEvents BtnGo As System.Windows.Forms.Button
    Friend WithEvents GrpHelp As System.Windows.Forms.GroupBox
    Friend WithEvents PnlHelp As System.Windows.Forms.Panel
    Friend WithEvents BndAllocation As System.Windows.Forms.Button
    Friend WithEvents BndGeoproc As System.Windows.Forms.Button
    Friend WithEvents WizName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WizRun As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents BtnExpand As System.Windows.Forms.Button
    Friend WithEvents BtnAbout As System.Windows.Forms.Button
    Friend WithEvents BtnRegister As System.Windows.Forms.Button
    Friend WithEvents BtnRequest As System.Windows.Forms.Button
    Friend WithEvents BndSampling As System.Windows.Forms.Button
    Friend WithEvents BndFields As System.Windows.Forms.Button
    Friend WithEvents BndLinRef As System.Windows.Forms.Button
    Friend WithEvents BndSurface As System.Windows.Forms.Button
    Friend WithEvents BndBasic As System.Windows.Forms.Button
    Friend WithEvents BndMisc As System.Windows.Forms.Button
    Friend WithEvents BndInout As System.Windows.Forms.Button
End Class
End Namespace
