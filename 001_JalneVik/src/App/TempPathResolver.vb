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
            sTemp2 = sTemp(nBound)
            sGDB = sTemp(0)

            If UCase$(sTemp2) <> ResourceLoader.ane(80629) Then
                sGDB = sTemp(0)
                ' Segment 0 is never tested here. An empty sPath gives nBound 0, so the loop is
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
                sGDB = sPath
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

End Module
End Namespace
