' On load, the log check box is ticked when ErrorReport's send-email value reads "TRUE" in any
' letter case. The action button closes the form, and closing disposes it.
Namespace App
Friend Class ResultLogoForm
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the window handle as IntPtr; a nonzero result means the window was brought to the
    ''' foreground.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

    Private Sub ActionButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ActionButton.Click
        Me.Close()
    End Sub

    Private Sub ResultLogoForm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()

    End Sub

    Private Sub ResultLogoForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ErrorRepoertInterface As New ErrorReport()

        ' UCase lets "true" in any case tick the box; any other text leaves it clear.
        If UCase(ErrorRepoertInterface.Get_SendEmail()) = "TRUE" Then
            Me.LogCheckBox.Checked = True
        Else
            Me.LogCheckBox.Checked = False
        End If
    End Sub

End Class
End Namespace
