Option Strict Off
Option Explicit On
Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class AngleInputForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Me.components IsNot Nothing Then
                Me.components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents DegreesList As System.Windows.Forms.ComboBox
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SecondsLabel As System.Windows.Forms.Label
    Friend WithEvents MinutesLabel As System.Windows.Forms.Label
    Friend WithEvents DegreesLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents SecondsList As System.Windows.Forms.ComboBox
    Friend WithEvents MinutesList As System.Windows.Forms.ComboBox
#End Region
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
