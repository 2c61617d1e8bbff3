Namespace App
Module TempPathResolver

    ''' <summary>
    ''' Returns sPath cut after the first segment whose upper-cased form equals the marker string,
    ''' keeping that segment. Returns empty if no segment matches or anything throws.
    ''' </summary>
    Public Function ET_GetTrueWinTemp(ByVal sPath As String) As String
        Try
            Dim sTemp As String()
            Dim sTemp2 As String
            Dim nCounter As Integer
            Dim nBound As Integer
            Dim bFlag As Boolean
            Dim sGDB As String

            sTemp = Split(sPath, ResourceLoader.ane(66599))
            nBound = UBound(sTemp)
            bFlag = False
            sTemp2 = sTemp(0)
            sGDB = sTemp(0)

            If UCase$(sTemp2) <> ResourceLoader.ane(80629) Then
                sGDB = sTemp(0)
                ' Segment 0 is tested above. An empty sPath gives nBound 0, so the loop is
                ' skipped.
                For nCounter = 1 To nBound
                    sGDB = sGDB & ResourceLoader.ane(66599) & sTemp(nCounter)
                    If UCase$(sTemp(nCounter)) = ResourceLoader.ane(80629) Then
                        bFlag = True
                        Exit For
                    End If
                Next
            Else
                bFlag = True
                sGDB = sTemp(0)
            End If

            If bFlag Then
                Return sGDB
            Else
                Return ""
            End If
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The temporary folder, without a trailing separator: callers add their own.
    ''' </summary>
    Public Function GetTempPath() As String
        Return IO.Path.GetTempPath().TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
    End Function
    Public Function TempFolder() As String
        Return GetTempPath()
    End Function

    ''' <summary>
    ''' A value kept for the user under HKEY_CURRENT_USER\Software\DisplayTitle (the registration values
    ''' the About box reads). Empty when it is not there. Nothing in this code writes one.
    ''' </summary>
    Public Function ReadValue(ByVal name As String) As String
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & SharedDefinitions.DisplayTitle)
                If key Is Nothing Then Return String.Empty
                Return CStr(key.GetValue(name, String.Empty))
            End Using
        Catch ex As Exception When TypeOf ex Is Security.SecurityException OrElse TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The product's licence: the stored key when it holds (KeyTable.IsValid), else empty.
    ''' </summary>
    Public Function GetLicence() As String
        Return If(KeyTable.IsRegistered(), KeyTable.GetKey(), String.Empty)
    End Function

    ''' <summary>
    ''' True for a single-user installation, one that takes no licence from a licence server
    ''' (LimitsDisabled marks a server licence). The extension then runs; without a key that holds it
    ''' runs unregistered, within its limits.
    ''' </summary>
    Public Function IsPersonalOrNonSDELicence() As Boolean
        Return Not SharedDefinitions.LimitsDisabled
    End Function

End Module
End Namespace
