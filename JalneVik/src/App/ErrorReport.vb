Namespace App
''' <summary>
''' The stored result-dialog options the settings and result forms show, as the text "True" or "False".
''' </summary>
Friend Class ErrorReport
    ''' <summary>Whether the main window closes when a wizard finishes (setting closeMainDialog).</summary>
    Public Function Get_CloseMainForm() As String
        Return CStr(SettingsAccessor.Settings.closeMainDialog)
    End Function

    ''' <summary>Whether the result is mailed with its log: no setting holds it, so it is never on.</summary>
    Public Function Get_SendEmail() As String
        Return CStr(False)
    End Function
End Class
End Namespace
