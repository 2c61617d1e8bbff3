Option Strict Off
Option Explicit On
Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class PreviewForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public HelpToolTip As System.Windows.Forms.ToolTip

    Public WithEvents LogoPicture As System.Windows.Forms.PictureBox
    Public WithEvents ActionButton As System.Windows.Forms.Button
    Public WithEvents PreviewGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PreviewTextBox As System.Windows.Forms.TextBox
#End Region
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
