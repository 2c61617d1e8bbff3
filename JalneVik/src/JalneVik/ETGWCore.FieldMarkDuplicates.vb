' Marks the records of a feature class that share a value in one field, by passing them to
' DuplicateFinder.MarkDuplicates. The work runs only after a null check and two requirement checks
' pass. Every outcome is reported through DialogHelper: a start message comes before the work,
' then a success or failure message and the closing message 54036. The result is False whenever
' the work is skipped, returns False or throws.
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik
Partial Public Class ETGWCore

#Region "Internal Methods"

    ''' <summary>
    ''' bID goes straight to DuplicateFinder.MarkDuplicates together with resource string 62355, and
    ''' this method does not read it itself.
    ''' </summary>
    Public Function FieldMarkDuplicates(ByVal pInFC As IFeatureClass, _
                                        ByVal sInField As String, _
                                        Optional ByVal bID As Boolean = False) As Boolean
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' PURPOSE: Mark duplicate records
        '
        '
        ' INPUT: pInFC: An input feature class
        '        sInField: The field checked for duplicate values
        '
        ' OUTPUT: True if the duplicates were marked
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        '----------------------------
        ' Error Handling Setup
        '----------------------------
        Try
            ' Runs inside the Try, before any other step, so an exception it raises is reported by
            ' the Catch block and the method returns False.
            NativeMethods.Initialize()

            Dim sTitle As String = ResourceLoader.GetString(62312)
            Dim sErrMsg As String = String.Empty
            Dim sMessage As String
            Dim pFC As IFeatureClass = Nothing
            Dim bResult As Boolean = False
            Dim bLicensed As Boolean

            ' NULL Check
            If pInFC Is Nothing Then
                ' A null feature class returns False at once, without the closing message 54036
                ' that every later exit shows.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sTitle, True)
                Return False
            End If

            sMessage = NativeMethods.GetDatasetName(pInFC)

            '----------------------------
            ' Check requirements
            '----------------------------
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                ' When twice Offsets(5) plus Offsets(2) plus Offsets(9) differs from 10, the work
                ' is skipped: bResult stays False and sErrMsg carries text 53921 into the failure
                ' message.
                bLicensed = NativeMethods.CheckLicense(ResourceLoader.GetString(148))
                sErrMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                ' If the first gate passes but the key from KeyTable.GetKey fails
                ' KeyTable.IsValid, the work is also skipped and sErrMsg becomes text 53962.
                Call NativeMethods.CheckLicense(ResourceLoader.GetString(148))
                sErrMsg = ResourceLoader.GetString(53962)
            Else
                ' The start message is shown before the work, so it appears even when
                ' MarkDuplicates later throws.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sTitle, True)

                ' Do the work here
                bResult = DuplicateFinder.MarkDuplicates(pInFC, _
                                                         sInField, _
                                                         bID, ResourceLoader.GetString(62355))
            End If

            ' bResult is False both when a check failed and when MarkDuplicates returned False; in
            ' the second case sErrMsg is still empty, so only text 54021 is shown.
            If Not bResult Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sErrMsg, sTitle, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sTitle, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            End If

            Return bResult

        Catch ex As Exception
            ' An exception from any step, including the dialogs, returns False after the failure
            ' message with its text and the closing message 54036.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(62312), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return False
        End Try

    End Function

#End Region

End Class
End Namespace
