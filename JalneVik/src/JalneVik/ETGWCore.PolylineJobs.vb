' Runs polyline-processing operations of FeatureClassBuilder behind one shared guard sequence on
' the partial ETGWCore class. Each public method clears the message area and checks the input
' feature class and its class type. It then checks a weighted sum of LookupTables.Offsets and
' whether the extension is enabled, and most methods also refuse an output name that already
' exists. Only when every guard passes is the builder called, and success is judged by whether an
' output came back. sRestoreMsg carries the reason for a refusal into the single failure log line.
' Exceptions are caught, logged with their message, and turned into Nothing or False.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports ETGWCommonApp
Imports ESRI.ArcGIS.Location
Imports App

Namespace JalneVik
Partial Public Class ETGWCore

    ''' <summary>
    ''' Merges across pseudo nodes into a new feature class named sOutFName and returns it, or
    ''' Nothing on any refusal, failure or exception. Callers may pass their own updateRules. If
    ''' they pass none, a default set is built so that every editable field outside dissolveFields
    ''' gets the same rule.
    ''' </summary>
    Public Function CleanPseudoNodes(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                     ByVal sOutFName As String, _
                                     ByVal dissolveFields As List(Of String), _
                                     Optional ByVal updateRules As Dictionary(Of String, String) = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try

            ' Messages are cleared first so the log shows only what this run writes.
            NativeMethods.ClearMessages()
            ' sSource labels every log entry of this run. The Catch block reads message 11362
            ' again because sSource is declared inside the Try and is out of scope there.
            Dim sSource As String = ResourceLoader.Message(11362) 'methodName
            ' Stays empty unless a guard below refuses to run. It is then appended to the failure
            ' line at the end, so the log says why nothing was produced.
            Dim sRestoreMsg As String = String.Empty
            ' Stays Nothing on every guard-failure branch, so the one check after the If block
            ' handles guard refusals and builder failures alike.
            Dim pOutFC As IFeatureClass = Nothing
            ' A missing input returns at once, without the completion and box-clearing lines
            ' written later.
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            ' Only classes whose type string equals message 9338 go on. Any other type is logged
            ' with 54502 and returns before the guard chain.
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54502), sSource, True) 'Wrong geometry type
                Return Nothing
            End If
            ' Adds twice entry 5 of LookupTables.Offsets to entries 2 and 9 and requires exactly
            ' 10. For example, entries of 3, 2 and 2 give 2*3+2+2 = 10 and processing continues.
            ' Any other sum skips the builder and ends in the failure branch.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                ' On a mismatch the startup window opens with message 148, and the suffix 53921 is
                ' recorded for the failure line.
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                ' Runs only after the sum check passed. If the extension for the key from
                ' KeyTable.GetExtensionKey is not enabled, the same window opens and suffix 53962
                ' is recorded instead.
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An output name that FieldHelper.Exists reports as present is never
                    ' overwritten. No builder call is made, and suffix 53983 explains the refusal.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        ' The start line is written only once all guards have passed, so its
                        ' presence in the log shows the builder was reached.
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        ' A caller-supplied dictionary is passed on untouched. Only a missing one
                        ' is replaced by the defaults built below.
                        If updateRules Is Nothing Then
                            updateRules = New Dictionary(Of String, String)
                            Dim pFields As IFields = pInFC.Fields
                            ' Walks every field of the input class, with indices from 0 to
                            ' FieldCount - 1.
                            For i As Integer = 0 To pFields.FieldCount - 1
                                Dim pField As IField = pFields.Field(i)
                                ' Fields the class reports as not editable get no rule.
                                If pField.Editable Then
                                    ' Dissolve fields define the grouping, so they get no update
                                    ' rule. List.Contains compares names exactly, so "NAME" in
                                    ' dissolveFields does not exclude a field called "Name". A
                                    ' Nothing dissolveFields throws here and is logged by the
                                    ' Catch block.
                                    If Not dissolveFields.Contains(pField.Name) Then
                                        ' Every remaining field gets the same rule text, message
                                        ' 58231.
                                        updateRules.Add(pField.Name, ResourceLoader.Message(58231))
                                    End If
                                End If
                            Next
                        End If
                        ' The builder creates the output. A Nothing result falls into the failure
                        ' branch below.
                        pOutFC = FeatureClassBuilder.CleanPseudoNodes(pInFC, sOutFName, dissolveFields, updateRules)
                    End If
                End If
            End If
            ' For example, when the output already exists the logged line is message 54021
            ' followed by the 53983 text.
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                ' A WriteToLog call with an empty source and False is how the message text box is
                ' cleared. It follows both the failure and the success line.
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            ' Any exception is logged with its cause, the message text box is cleared, and
            ' Nothing is returned.
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(11362), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Densifies the input polylines into a new class named sOutFName. dMaxSegmentLength and
    ''' dDeviation, which defaults to 0.0, are passed to the builder without any range check here.
    ''' Returns the new class or Nothing.
    ''' </summary>
    Public Function Densify(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                            ByVal sOutFName As String, _
                            ByVal dMaxSegmentLength As Double, _
                            Optional ByVal dDeviation As Double = 0.0) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try

            NativeMethods.ClearMessages()
            ' Message 11992 is read again in the Catch block, where sSource is out of scope.
            Dim sSource As String = ResourceLoader.Message(11992) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            ' Accepts only the class type matching message 9338, as in CleanPseudoNodes.
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54502), sSource, True) 'Wrong geometry type
                Return Nothing
            End If
            ' Same weighted-sum check as in CleanPseudoNodes. A mismatch leaves pOutFC Nothing and
            ' records suffix 53921.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                ' A disabled extension records suffix 53962 and skips the builder.
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An existing output name blocks the run with suffix 53983 rather than
                    ' overwriting the data.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        ' Message 54199 is passed as the fifth argument, after the two tolerance
                        ' values.
                        pOutFC = FeatureClassBuilder.Densify(pInFC, sOutFName, dMaxSegmentLength, dDeviation, ResourceLoader.Message(54199)) 'OID
                    End If
                End If
            End If
            ' Covers both a guard refusal and a Nothing result from the builder.
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            ' The exception text is appended to message 54021, so the cause appears on the same
            ' log line.
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(11992), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the nodes of the input polylines to a new class named sOutFName. The three flags all
    ''' default to True and choose which node kinds are exported. Returns the new class or Nothing.
    ''' </summary>
    Public Function ExportNodes(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                ByVal sOutFName As String, _
                                ByVal sLinkField As String, _
                                Optional ByVal bDangling As Boolean = True, _
                                Optional ByVal bPseudo As Boolean = True, _
                                Optional ByVal bRegular As Boolean = True) As IFeatureClass
        Try

            ' Clears earlier messages before this run logs anything.
            NativeMethods.ClearMessages()
            Dim sSource As String = ResourceLoader.Message(10527) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            ' A wrong class type is reported with message 59613 here rather than 54502 as in the
            ' other polyline methods.
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(59613), sSource, True) 'Wrong input
                Return Nothing
            End If
            ' Same weighted-sum guard as the other methods, with suffix 53921 on a mismatch.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An existing output name blocks the run with suffix 53983.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        ' The builder takes the flags first and sLinkField last, which differs
                        ' from this method's parameter order. Keep the two orders matched when
                        ' either signature changes.
                        pOutFC = FeatureClassBuilder.ExportNodes(pInFC, sOutFName, bDangling, bPseudo, bRegular, sLinkField)
                    End If
                End If
            End If
            ' Any guard refusal or builder failure ends here with Nothing.
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(10527), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Produces a copy of the input polylines in sOutFName, with their direction chosen by
    ''' sDirection from Z values. Only message 59934 (EndToStart) and message 59955 (StartToEnd) are
    ''' recognised. Returns the new class or Nothing.
    ''' </summary>
    Public Function FlipPolylineZ(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                  ByVal sOutFName As String, _
                                  ByVal sDirection As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try

            NativeMethods.ClearMessages()
            Dim sSource As String = ResourceLoader.Message(52782) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            ' Rejects any class type other than message 9338, logging 59613.
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(59613), sSource, True) 'Wrong geometry type
                Return Nothing
            End If
            ' An unrecognised direction is only logged, not returned. The run continues, and the
            ' value is later treated like message 59934.
            If Not (sDirection = ResourceLoader.Message(59934) Or sDirection = ResourceLoader.Message(59955)) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(59972), sSource, True) '59972=Wrong input; 59934=EndToStart; 59955=StartToEnd
            End If
            ' Same weighted-sum guard as the other methods.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An existing output name blocks the run with suffix 53983.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        ' Turns the direction text into the builder's flag. 59934 gives True and
                        ' 59955 gives False. Anything else, already logged above, also gives True.
                        Dim bReverse As Boolean
                        If sDirection = ResourceLoader.Message(59934) Then 'EndToStart
                            bReverse = True
                        ElseIf sDirection = ResourceLoader.Message(59955) Then 'StartToEnd
                            bReverse = False
                        Else
                            bReverse = True
                        End If
                        ' The builder receives only the derived flag, not the text.
                        pOutFC = FeatureClassBuilder.FlipPolylineZ(pInFC, sOutFName, bReverse)
                    End If
                End If
            End If
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(52782), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Generalizes the input polylines with tolerance dGenTol into a new class named sOutFName. The
    ''' tolerance is passed on without a range check. Returns the new class or Nothing.
    ''' </summary>
    Public Function GeneralizePolylines(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                        ByVal sOutFName As String, _
                                        ByVal dGenTol As Double) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try

            NativeMethods.ClearMessages()
            Dim sSource As String = ResourceLoader.Message(11651) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            ' Only the class type matching message 9338 is accepted.
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54502), sSource, True) 'Wrong geometry type
                Return Nothing
            End If
            ' Same weighted-sum guard as the other methods.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An existing output name blocks the run with suffix 53983.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        ' Message 54199 is passed after the tolerance, as in Densify.
                        pOutFC = FeatureClassBuilder.Generalize(pInFC, sOutFName, dGenTol, ResourceLoader.Message(54199)) 'OID
                    End If
                End If
            End If
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(11651), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a new class named sOutFName that describes Z values of the input. The two precisions
    ''' default to 2, and dNodata defaults to 999999999.0. All three go to the builder unchanged.
    ''' Returns the new class or Nothing.
    ''' </summary>
    Public Function GetZCharacteristics(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                        ByVal sOutFName As String, _
                                        Optional ByVal iLinearPrecision As Short = 2, _
                                        Optional ByVal iAngularPrecision As Short = 2, _
                                        Optional ByVal dNodata As Double = 999999999.0) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try

            NativeMethods.ClearMessages()
            Dim sSource As String = ResourceLoader.Message(23480) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            ' Unlike the other methods, this check rejects the class types of messages 9338 and
            ' 9171 and accepts any other type. Or evaluates both sides, so GetClassTypeString is
            ' called twice.
            If NativeMethods.GetClassTypeString(pInFC) = ResourceLoader.Message(9338) Or NativeMethods.GetClassTypeString(pInFC) = ResourceLoader.Message(9171) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(60065), sSource, True) 'Wrong input
                Return Nothing
            End If
            ' Same weighted-sum guard as the other methods.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An existing output name blocks the run with suffix 53983.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        ' The output class is expected back through the pOutFC argument. Success
                        ' below is judged only by whether pOutFC is set after this call. sSource
                        ' is passed so the builder can label its own log entries.
                        Dim bResult As Boolean = FeatureClassBuilder.GetZCharacteristics(pInFC, True, sOutFName, pOutFC, sSource, iLinearPrecision, iAngularPrecision, dNodata)
                    End If
                End If
            End If
            ' A refusal, or a builder call that leaves pOutFC unset, ends here with Nothing.
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(23480), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs PolylineDescription on the input class itself and reports success as True or False. No
    ''' output name is involved, so there is no existing-name check. bCalculateFract defaults to
    ''' False and iPrecision to 2.
    ''' </summary>
    Public Function PolylineCharacteristics(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, Optional ByVal bCalculateFract As Boolean = False, Optional ByVal iPrecision As Short = 2) As Boolean
        Try

            NativeMethods.ClearMessages()
            Dim sSource As String = ResourceLoader.Message(52084) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            ' Starts False, so every guard refusal falls into the failure branch below without
            ' extra code.
            Dim bResult As Boolean = False
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return False
            End If
            ' Only the class type matching message 9338 is accepted. Refusals here return False
            ' before the guard chain.
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54502), sSource, True) 'Wrong geometry type
                Return False
            End If
            Dim sGeoType As String = NativeMethods.GetClassTypeString(pInFC)
            ' Same weighted-sum guard as the other methods. A mismatch leaves bResult False.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                ' A disabled extension leaves bResult False and records suffix 53962.
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                    ' The builder's Boolean becomes this method's result directly.
                    bResult = FeatureClassBuilder.PolylineDescription(pInFC, bCalculateFract, iPrecision)
                End If
            End If
            ' Both branches end by clearing the message text box. Only the status line differs.
            If Not bResult Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Else
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            End If
            Return bResult

        Catch ex As Exception
            ' Any exception is logged with its cause and gives False.
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(52084), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Renodes the input polylines into a new class named sOutFName and returns it, or Nothing on
    ''' any refusal, failure or exception.
    ''' </summary>
    Public Function RenodePolylines(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                    ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try

            NativeMethods.ClearMessages()
            Dim sSource As String = ResourceLoader.Message(22251) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            ' Only the class type matching message 9338 is accepted.
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54502), sSource, True) 'Wrong geometry type
                Return Nothing
            End If
            ' Same weighted-sum guard as the other methods.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An existing output name blocks the run with suffix 53983.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        ' The builder takes only the input class and the output name.
                        pOutFC = FeatureClassBuilder.Renode(pInFC, sOutFName)
                    End If
                End If
            End If
            ' Covers guard refusals and a Nothing result from Renode alike.
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(22251), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Smooths the input polylines with a B-spline into a new class named sOutFName. Out-of-range
    ''' arguments are logged and replaced with defaults rather than rejected. Returns the new class
    ''' or Nothing.
    ''' </summary>
    Public Function SmoothBSpline(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                                  ByVal sOutFName As String, _
                                  ByVal iSmoothness As Short, _
                                  ByVal iFreedom As Short, _
                                  ByVal sPolylinesType As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Try

            NativeMethods.ClearMessages()
            Dim sSource As String = ResourceLoader.Message(10193) 'methodName
            Dim sRestoreMsg As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(53821), sSource, True) 'No input feature class available
                Return Nothing
            End If
            If NativeMethods.GetClassTypeString(pInFC) <> ResourceLoader.Message(9338) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54502), sSource, True) 'Wrong geometry type
                Return Nothing
            End If
            ' Accepted values run from 2 to 20 inclusive. For example, 25 is logged and replaced
            ' by 3, while 20 is kept.
            If iSmoothness < 2 Or iSmoothness > 20 Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(59197), sSource, True) 'Smoothness should be from 2 to 20
                iSmoothness = 3
            End If
            ' Accepted values run from 3 to 10 inclusive. For example, 2 is logged and becomes 5.
            If iFreedom < 3 Or iFreedom > 10 Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(59306), sSource, True) 'Freedom should be from 3 to 10
                iFreedom = 5
            End If
            ' Only the texts of messages 60130 and 60145 are valid. Anything else is logged and
            ' replaced by 60145.
            If Not (sPolylinesType = ResourceLoader.Message(60130) Or sPolylinesType = ResourceLoader.Message(60145)) Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(60158), sSource, True) 'Wrong input for what to do with polylines
                sPolylinesType = ResourceLoader.Message(60145)
            End If
            ' The range fixes above happen before this guard, so their log lines appear even when
            ' the run is refused.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                sRestoreMsg = ResourceLoader.Message(53921) '. Session variables reset
            Else
                If Not KeyTable.IsExtensionEnabled(KeyTable.GetExtensionKey()) Then
                    Dim bDisposedOK As Boolean = NativeMethods.OpenStartupWindow(ResourceLoader.Message(148)) 'CloseWindow
                    sRestoreMsg = ResourceLoader.Message(53962) '. Session variables reset.
                Else
                    ' An existing output name blocks the run with suffix 53983.
                    If FieldHelper.Exists(sOutFName) Then
                        sRestoreMsg = ResourceLoader.Message(53983) '. Existing data not overwritten. Session variables reset.
                    Else
                        Call DialogHelper.WriteToLog(ResourceLoader.Message(54010), sSource, True) 'Starting the process
                        Dim bKeepNodes As Boolean
                        ' Only message 60130 keeps nodes. The fallback value 60145 gives False.
                        If sPolylinesType = ResourceLoader.Message(60130) Then
                            bKeepNodes = True
                        Else
                            bKeepNodes = False
                        End If
                        ' Message 59409 is passed as the method argument, and the last two
                        ' arguments are always 0.0 from this wrapper.
                        pOutFC = FeatureClassBuilder.SmoothLines(pInFC, sOutFName, ResourceLoader.Message(59409), iSmoothness, iFreedom, bKeepNodes, 0.0, 0.0)
                    End If
                End If
            End If
            ' A refusal or a Nothing result from SmoothLines ends here.
            If pOutFC Is Nothing Then
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & sRestoreMsg, sSource, True) 'Operation is completed with errors
                Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
                Return Nothing
            End If
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54127), sSource, True) 'Operation is successfully completed
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return pOutFC

        Catch ex As Exception
            ' The exception text is appended to message 54021, and message 10193 is read again
            ' because sSource is out of scope here.
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54021) & ex.Message, ResourceLoader.Message(10193), True) 'Operation is completed with errors
            Call DialogHelper.WriteToLog(ResourceLoader.Message(54036), "", False) 'clearing the message text box
            Return Nothing
        End Try
    End Function

End Class
End Namespace
