' Lets the user pick one Excel .xls file: the primary button shows a single-select dialog, and
' confirming a file closes the form, which then disposes itself.
Namespace App
Friend Class OpenLogoForm
	Inherits System.Windows.Forms.Form

    Private Sub PrimaryButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PrimaryButton.Click
        Me.LogoFileDialog.Filter = "Excel table (*.xls)|*.xls"
        Me.LogoFileDialog.Multiselect = False
        Me.LogoFileDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' FileOk fires only when a file is confirmed, so cancelling the dialog leaves the form open.
    ''' </summary>
    Private Sub LogoFileDialog_FileOk(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles LogoFileDialog.FileOk
        Me.Close()
    End Sub

    Private Sub OpenLogoForm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()

    End Sub
End Class
End Namespace
