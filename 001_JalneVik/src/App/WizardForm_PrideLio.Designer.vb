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
