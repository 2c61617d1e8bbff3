Namespace App
''' <summary>
''' Log viewer: on load its text box shows the lines of the extension's log (DialogHelper.LogPath);
''' Clear and Close empty the box, not the log.
''' </summary>
Friend Class LogForm
	Inherits System.Windows.Forms.Form

    Private Sub ClearButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ClearButton.Click
        LogTextBox.Clear()
    End Sub

    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        ' Cleared before closing; a later open reads the log again.
        LogTextBox.Clear()
        Me.Close()
    End Sub

	Private Sub LogForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		LogTextBox.Clear()
        LogTextBox.Multiline = True
        LogTextBox.WordWrap = False
        LogTextBox.ScrollBars = ScrollBars.Both
        LogTextBox.Size = New Drawing.Size(640, 360)
        If IO.File.Exists(DialogHelper.LogPath) Then LogTextBox.Lines = IO.File.ReadAllLines(DialogHelper.LogPath)
    End Sub
End Class
End Namespace
