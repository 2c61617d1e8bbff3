' Form with two buttons: Save sets up and shows a text-file save dialog, Mail closes the form, and
' closing disposes it.
Namespace App
Friend Class MailSaveForm
	Inherits System.Windows.Forms.Form
    Private Sub SaveButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SaveButton.Click

        SaveDialog.Filter = "Text files (*.txt)|*.txt"
        SaveDialog.Title = "Save report"
        SaveDialog.ValidateNames = True

        SaveDialog.ShowDialog()


    End Sub

  
    Private Sub MailButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MailButton.Click
        Me.Close()
    End Sub

    Private Sub MailSaveForm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposing on FormClosed releases the form, so the same instance cannot be shown again.
        Me.Dispose()
    End Sub
End Class
End Namespace
