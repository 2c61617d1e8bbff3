Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public _helpTips As ToolTip
    Public WithEvents ResultShapeButton As Button
    Public WithEvents ResultTextBox As TextBox
    Public WithEvents CurrentLabel As Label
    Public WithEvents SecondLabel As Label
    Public WithEvents FirstLabel As Label
    Public WithEvents OptionsGroup As GroupBox
    Public Shadows WithEvents CancelButton As Button
    Public WithEvents OkButton As Button
    Friend WithEvents CloseMainCheckBox As CheckBox
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
