' Result dialog whose check box mirrors the closeMainDialog choice. Loading clears the text box
' and label and sets the box from ErrorReport; Cancel closes without saving anything.
Namespace App
Friend Class ResultForm

    Private Sub CancelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>Keeps the box in the setting closeMainDialog, which the next load reads back, and closes.</summary>
    Private Sub OkButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkButton.Click
        SettingsAccessor.Settings.closeMainDialog = Me.CloseMainCheckBox.Checked
        SettingsAccessor.Settings.Save()
        Me.Close()
    End Sub

    Private Sub ResultForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.ResultTextBox.Text = ""
        Me.CurrentLabel.Text = ""

        Dim ErrorRepoertInterface As New ErrorReport()

        ' UCase makes the check case-insensitive, so "true" or "True" also tick the box; any other
        ' text clears it.
        If UCase(ErrorRepoertInterface.Get_CloseMainForm()) = "TRUE" Then
            Me.CloseMainCheckBox.Checked = True
        Else
            Me.CloseMainCheckBox.Checked = False
        End If

    End Sub

End Class
End Namespace
