Namespace App
''' <summary>
''' Log viewer whose text box is emptied on load, on Clear and on Close, so a reused form never
''' shows entries from an earlier run.
''' </summary>
Friend Class LogForm
	Inherits System.Windows.Forms.Form

    Private Sub ClearButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ClearButton.Click
        LogTextBox.Clear()
    End Sub

    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        ' Cleared before closing so that a later reopen starts empty.
        LogTextBox.Clear()
        Me.Close()
    End Sub

	Private Sub LogForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		LogTextBox.Clear()
    End Sub
End Class
End Namespace
