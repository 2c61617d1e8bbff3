' Each public routine here is an entry point that checks its input and then passes the work to a
' worker: PolygonGeneralizer, PolygonSnapper, BufferBuilder or FeatureClassBuilder. Every routine
' first calls NativeMethods.CloseOutput and rejects a Nothing input or a wrong dataset type. It
' then runs two gates in order: an arithmetic test on LookupTables.Offsets, then KeyTable.IsValid
' on KeyTable.GetKey. Where an output name is taken, FieldHelper.Exists must report it absent
' before the worker runs. All user text comes from ResourceLoader by numeric id and is shown
' through DialogHelper.ShowMessage. Once the gates are reached, a run ends with failure message
' 54021 plus a reason, or success message 54127, followed by closing message 54036.
Imports ESRI.ArcGIS.Geodatabase
Imports App

Namespace JalneVik

Partial Public Class ETGWCore

#Region "Cleaning tools"


#Region "Polygon Characteristics"

    ''' <summary>
    ''' Runs PolygonGeneralizer.PolygonCharacteristics on pInFC, passing the depth and fract flags
    ''' and iPrecision through unchanged, and returns that call's Boolean. No output name is taken
    ''' here, so unlike the other routines there is no FieldHelper.Exists check.
    ''' </summary>
    Public Function PolygonCharacteristics(ByVal pInFC As IFeatureClass, Optional ByVal bCalculateDepth As Boolean = False, Optional ByVal bCalculateFract As Boolean = False, Optional ByVal iPrecision As Short = 2) As Boolean

        Try

            ' CloseOutput runs before any validation, so an earlier output is closed even when
            ' this run is rejected a few lines later.
            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim bStartEditing As Boolean
            Dim sFCName As String
            Dim pInLayer As IFeatureClass
            Dim bProcOK As Boolean

            sProcName = ResourceLoader.GetString(33718) 'Polygon Characteristics
            sLastError = ""
            pInLayer = Nothing
            ' bProcOK starts False, so a failure at either gate reaches the failure message
            ' without the worker ever being called.
            bProcOK = False

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return False
            End If

            ' GetDatasetType must return exactly the text of resource 9171. Any other type ends
            ' the call with False after only message 54315, so the closing message 54036 is not
            ' shown on this path.
            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9171)) Then
                '   String %1 is not a featureclass
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54315), sProcName, True)
                Return False
            End If

            sFCName = NativeMethods.GetDatasetType(pInFC)

            ' The first gate needs 2 * Offsets(5) + Offsets(2) + Offsets(9) to equal 10. For
            ' example, the values 3, 2 and 2 give 6 + 2 + 2 = 10 and pass; any other sum shows
            ' warning 148 and records reason 53921.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                ' The second gate is reached only when the first passes. KeyTable.IsValid must
                ' accept the key from KeyTable.GetKey; otherwise warning 148 is shown and reason
                ' 53962 is recorded.
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    ' Message 54010 appears only after both gates pass, immediately before the
                    ' worker is invoked.
                    Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                    'Checking for precondition to run '
                    bProcOK = PolygonGeneralizer.PolygonCharacteristics(pInFC, bCalculateDepth, bCalculateFract, iPrecision)
                End If
            End If

            ' Example: if the first gate fails, bProcOK is still False, so the user sees 54021
            ' followed by the text of 53921, then 54036. An empty sLastError means the worker
            ' itself returned False.
            If Not bProcOK Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return bProcOK
            End If


            ' On success the process name goes with message 54127, and the untitled closing
            ' message 54036 follows, the same pairing as on the failure path.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return bProcOK
        Catch ex As Exception
            ' Any exception ends the routine with False, after the failure message with the
            ' exception text and the closing message 54036 are shown.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(33718), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return False
        End Try
    End Function
#End Region

#Region "Polygons to lines (Advanced)"

    ''' <summary>
    ''' Converts pInFC to polylines under the name sOutFName through
    ''' PolygonGeneralizer.PolygonToPolyline, passing dFuzzy and sLinkField unchanged. A non-blank
    ''' sLabelsFName turns on the labels output. Returns the new feature class, or Nothing on any
    ''' failure.
    ''' </summary>
    Public Function PolygonToPolylineAdvanced(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, ByVal sLinkField As String, Optional ByVal sLabelsFName As String = "") As IFeatureClass

        Try


            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim pOutFC As IFeatureClass
            Dim bStartEditing As Boolean
            Dim bShowWarnings As Boolean
            Dim pLableFC As IFeatureClass

            sProcName = ResourceLoader.GetString(36410)
            'Polygon to Polyline (Advanced)
            sLastError = ""
            pOutFC = Nothing

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If

            ' Both polygon-based tools here accept only the dataset type text of resource 9171 and
            ' reject anything else with 54315.
            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9171)) Then
                '   String %1 is not a featureclass
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54315), sProcName, True)
                Return Nothing
            End If

            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    ' An existing output name blocks the run: reason 53983 is recorded and pOutFC
                    ' stays Nothing, so control goes straight to the failure message.
                    If FieldHelper.Exists(sOutFName) Then
                        sLastError = ResourceLoader.GetString(53983)
                        'The output dataset already exists!
                    Else
                        Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                        'Checking for precondition to run '
                        pLableFC = Nothing
                        ' A labels name that is empty or only spaces counts as blank, because of
                        ' Trim, and turns warnings off. The untrimmed sLabelsFName is still what
                        ' reaches the worker.
                        If Len(Trim(sLabelsFName)) = 0 Then
                            bShowWarnings = False
                        Else
                            ' An existing labels dataset does not stop the run. Reason 59088 is
                            ' recorded, the labels name is cleared and warnings are turned off,
                            ' and the conversion still proceeds. That reason is shown only if the
                            ' conversion then returns Nothing.
                            If FieldHelper.Exists(sLabelsFName) Then
                                sLastError = ResourceLoader.GetString(59088)
                                'The labels output dataset already exists
                                bShowWarnings = False
                                sLabelsFName = ""
                            Else
                                bShowWarnings = True
                            End If
                        End If
                        ' pLableFC goes in as Nothing and is not read again in this routine. The
                        ' result is judged only by pOutFC.
                        pOutFC = PolygonGeneralizer.PolygonToPolyline(pInFC, sOutFName, dFuzzy, sLinkField, bShowWarnings, sLabelsFName, pLableFC)
                    End If
                End If
            End If

            ' Example: with an existing output name, the worker is never called and the message
            ' reads 54021 followed by the text of 53983.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If


            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return pOutFC
        Catch ex As Exception
            ' The catch uses the resource id directly instead of sProcName, because sProcName is
            ' declared inside the Try block and is out of scope in the Catch.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(36410), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Smooth Polygons Advanced"
    ''' <summary>
    ''' Smooths the polygons of pInFC into a new dataset through
    ''' PolygonGeneralizer.SmoothPolygonsBS, after forcing iSmoothness and iFreedom into range.
    ''' dDensTol and dGenTol default to 0 and are passed on unchanged.
    ''' </summary>
    Public Function SmoothPolygonsBS(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal iSmoothness As Short, ByVal iFreedom As Short, Optional ByVal dDensTol As Double = 0, Optional ByVal dGenTol As Double = 0) As IFeatureClass

        Try

            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim pOutFC As IFeatureClass
            Dim bStartEditing As Boolean

            sProcName = ResourceLoader.GetString(29312)
            'Smoothing polygons
            sLastError = ""
            pOutFC = Nothing

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If

            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9171)) Then
                '   String %1 is not a featureclass
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54315), sProcName, True)
                Return Nothing
            End If

            ' An out-of-range smoothness does not stop the run: message 59197 is shown and 3 is
            ' used instead. For example, 25 fails the upper test and becomes 3, while 2 and 20
            ' themselves pass.
            If iSmoothness < 2 Or iSmoothness > 20 Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59197), sProcName, True)
                'Smoothness should be an integer between 2 and 20
                iSmoothness = 3
            End If

            ' Freedom works the same way, with bounds 3 to 10 inclusive. For example, 11 shows
            ' 59306 and continues as 5, while 10 is kept.
            If iFreedom < 3 Or iFreedom > 10 Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59306), sProcName, True)
                'Freedom should be an integer between 3 and 10
                iFreedom = 5
            End If

            ' The two gates are evaluated only after both corrections, so the corrected values are
            ' the ones the worker receives.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    ' The output name is checked only after both gates pass. A name rejected here
                    ' records 53983 and leaves pOutFC as Nothing.
                    If FieldHelper.Exists(sOutFName) Then
                        sLastError = ResourceLoader.GetString(53983)
                        'The output dataset already exists!
                    Else
                        ' Besides the corrected smoothness and freedom, the worker receives the
                        ' text of resource 59409 as its third argument.
                        Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                        'Checking for precondition to run '
                        pOutFC = PolygonGeneralizer.SmoothPolygonsBS(pInFC, sOutFName, ResourceLoader.GetString(59409), iSmoothness, iFreedom, dDensTol, dGenTol)
                    End If
                End If
            End If

            ' Example: if FieldHelper.Exists(sOutFName) is true, the user sees 54021 followed by
            ' 53983, then 54036, and Nothing is returned.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If


            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return pOutFC
        Catch ex As Exception
            ' The resource id is repeated here for the same scope reason as in the other catches;
            ' the exception text replaces sLastError.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(29312), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Snap polygons"
    ''' <summary>
    ''' Snaps the boundaries of pInFC to pRefFC into a new dataset. The sSnapWhat text decides
    ''' whether PolygonSnapper.SnapPolygonBoundaries or PolygonSnapper.SnapPolygons does the work.
    ''' bVertex and bNearest are passed through to either one.
    ''' </summary>
    Public Function SnapPolygons(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sSnapWhat As String, Optional ByVal bVertex As Boolean = False, Optional ByVal bNearest As Boolean = False) As IFeatureClass

        Try

            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim pOutFC As IFeatureClass
            Dim bStartEditing As Boolean
            Dim bSnapLinesOnly As Boolean

            sProcName = ResourceLoader.GetString(50652)
            'Snapping polygon boundaries
            sLastError = ""
            pOutFC = Nothing

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If

            ' A wrong input type here shows message 59424, not the 54315 used by the other polygon
            ' tools.
            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9171)) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59424), sProcName, True)
                Return Nothing
            End If

            ' pRefFC is checked only for Nothing; its dataset type is never tested.
            If pRefFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If


            ' sSnapWhat must equal resource 54356 or 59467. Any other value shows 59480 and is
            ' replaced with 54356 rather than ending the call.
            If sSnapWhat = ResourceLoader.GetString(54356) Or sSnapWhat = ResourceLoader.GetString(59467) Then
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59480), sProcName, True)
                'Invalid input for points/lines option
                sSnapWhat = ResourceLoader.GetString(54356)
            End If

            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    If FieldHelper.Exists(sOutFName) Then
                        sLastError = ResourceLoader.GetString(53983)
                        'The output dataset already exists!
                    Else
                        ' The mode comes from comparing the lower-cased sSnapWhat with resources
                        ' 59587 and 59600. Only a match with 59587 sets bSnapLinesOnly. Every
                        ' branch then resets sSnapWhat to 54356, so the worker always receives
                        ' that text.
                        Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                        'Checking for precondition to run '

                        If LCase(sSnapWhat) = ResourceLoader.GetString(59587) Then
                            bSnapLinesOnly = True
                            sSnapWhat = ResourceLoader.GetString(54356)
                        ElseIf LCase(sSnapWhat) = ResourceLoader.GetString(59600) Then
                            bSnapLinesOnly = False
                            sSnapWhat = ResourceLoader.GetString(54356)
                        Else
                            bSnapLinesOnly = False
                            sSnapWhat = ResourceLoader.GetString(54356)
                        End If

                        ' Only the lines-only case goes to SnapPolygonBoundaries. Otherwise
                        ' SnapPolygons gets the same options, plus sSnapWhat and a final False.
                        If bSnapLinesOnly Then
                            pOutFC = PolygonSnapper.SnapPolygonBoundaries(pInFC, pRefFC, sOutFName, dSnapTol, bVertex, bNearest, bSnapLinesOnly)
                        Else
                            pOutFC = PolygonSnapper.SnapPolygons(pInFC, pRefFC, sOutFName, dSnapTol, bVertex, bNearest, bSnapLinesOnly, sSnapWhat, False)
                        End If
                    End If
                End If
            End If

            ' This is also reached when the chosen snapper returns Nothing after both gates pass;
            ' sLastError is then empty, so only the text of 54021 precedes the closing message.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If


            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return pOutFC
        Catch ex As Exception
            ' Any exception, including one from the resource lookups in the mode choice, ends the
            ' call with Nothing after 54021 and 54036.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(50652), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Buffer polylines"
    ''' <summary>
    ''' Buffers the polylines of pInFC into a new dataset through BufferBuilder.BufferPolylines. The
    ''' side and end options must match resource strings, and the distance must come from a field or
    ''' from dBufferDistance.
    ''' </summary>
    Public Function BufferPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sSideOption As String, ByVal sEndOption As String, Optional ByVal sBufferDistanceField As String = "", Optional ByVal dBufferDistance As Double = 0, Optional ByVal bDissolveBuffers As Boolean = False) As IFeatureClass

        Try

            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim pOutFC As IFeatureClass
            Dim bStartEditing As Boolean
            Dim bIsRound As Boolean
            Dim bUseUserDistance As Boolean

            sProcName = ResourceLoader.GetString(42396)
            'Buffering polylines
            sLastError = ""
            pOutFC = Nothing

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If

            ' The polyline tools compare the type against resource 9338 instead of 9171, and show
            ' 59613 on a mismatch.
            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9338)) Then
                '   String %1 is not a polyline featureclass
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59613), sProcName, True)
                Return Nothing
            End If

            ' sSideOption must equal resource 55840, 55820 or 55829. Unlike the snap option, a bad
            ' value ends the call with Nothing and no closing message.
            If sSideOption = ResourceLoader.GetString(55840) Or sSideOption = ResourceLoader.GetString(55820) Or sSideOption = ResourceLoader.GetString(55829) Then
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59658), sProcName, True)
                Return Nothing
            End If

            ' sEndOption must match 59701 or 59712. Because of this check, the bIsRound choice
            ' below always takes one of its two branches.
            If sEndOption = ResourceLoader.GetString(59701) Or sEndOption = ResourceLoader.GetString(59712) Then
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59721), sProcName, True)
                Return Nothing
            End If

            ' The call is rejected only when both the field name is empty and the distance is
            ' exactly 0. A negative distance with an empty field passes this test.
            If sBufferDistanceField = "" And dBufferDistance = 0 Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59762), sProcName, True)
                'Please provide a buffer distance field or specify a buffer distance.
                Return Nothing
            End If

            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    If FieldHelper.Exists(sOutFName) Then
                        sLastError = ResourceLoader.GetString(53983)
                        'The output dataset already exists!
                    Else
                        Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                        'Checking for precondition to run '

                        If sEndOption = ResourceLoader.GetString(59712) Then
                            ' Resource 59712 sets bIsRound to True; 59701 leaves it False.
                            bIsRound = True
                        ElseIf sEndOption = ResourceLoader.GetString(59701) Then
                            bIsRound = False
                        End If

                        ' A positive dBufferDistance gives bUseUserDistance = False, and zero or
                        ' negative gives True. For example, a distance of 0 with a field name
                        ' supplied yields True, and 12.5 yields False.
                        If dBufferDistance > 0 Then
                            bUseUserDistance = False
                        Else
                            bUseUserDistance = True
                        End If

                        ' sLastError is handed to the builder with the options. The failure
                        ' message below shows whatever sLastError holds after this call.
                        pOutFC = BufferBuilder.BufferPolylines(pInFC, sOutFName, sSideOption, bIsRound, bDissolveBuffers, bUseUserDistance, dBufferDistance, sBufferDistanceField, sLastError)
                    End If
                End If
            End If

            ' This is reached both when a gate or the name check fails and when BufferBuilder
            ' returns Nothing.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If


            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(42396), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Clean contour gaps"
    ''' <summary>
    ''' After the shared checks, passes pInFC, sOutFName, sElevationField and dMaxGapToFill to
    ''' FeatureClassBuilder.CleanContourGaps. Note that the worker takes the field before the gap
    ''' size, the reverse of this routine's parameter order. Neither argument is checked here.
    ''' </summary>
    Public Function CleanContourGaps(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dMaxGapToFill As Double, ByVal sElevationField As String) As IFeatureClass

        Try

            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim pOutFC As IFeatureClass
            Dim bStartEditing As Boolean

            sProcName = ResourceLoader.GetString(37005)
            'Cleaning contour gaps
            sLastError = ""
            pOutFC = Nothing

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If

            ' Like the other polyline tools, this accepts only the type text of resource 9338.
            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9338)) Then
                '   String %1 is not a polyline featureclass
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59613), sProcName, True)
                Return Nothing
            End If

            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    If FieldHelper.Exists(sOutFName) Then
                        sLastError = ResourceLoader.GetString(53983)
                        'The output dataset already exists!
                    Else
                        ' The arguments are reordered in the worker call below; keep that order if
                        ' either signature changes.
                        Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                        'Checking for precondition to run '
                        pOutFC = FeatureClassBuilder.CleanContourGaps(pInFC, sOutFName, sElevationField, dMaxGapToFill)
                    End If
                End If
            End If

            ' Example: if the key check fails, the user sees 54021 followed by 53962, then 54036.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If


            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return pOutFC
        Catch ex As Exception
            ' The catch reports with resource 37005 directly, since sProcName is not in scope
            ' there.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(37005), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Clean dangles"
    ''' <summary>
    ''' Passes pInFC to FeatureClassBuilder.CleanDangles with dDanglingTol and both flags unchanged.
    ''' dFuzzy is substituted first when it is not positive.
    ''' </summary>
    Public Function CleanDangles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDanglingTol As Double, Optional ByVal bClosestNode As Boolean = False, Optional ByVal bNearest As Boolean = False, Optional ByVal dFuzzy As Double = 0) As IFeatureClass

        Try

            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim pOutFC As IFeatureClass
            Dim bStartEditing As Boolean

            sProcName = ResourceLoader.GetString(11155)
            'Trimming polyline ends
            sLastError = ""
            pOutFC = Nothing

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If

            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9338)) Then
                '   String %1 is not a polyline featureclass
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(59613), sProcName, True)
                Return Nothing
            End If

            ' A zero or negative dFuzzy, including the default 0, is replaced by
            ' NativeMethods.GetDefaultFuzzyTolerance(pInFC). This happens before the gates, so the
            ' worker receives that default instead. For example, -1 is replaced, while 0.001 is
            ' kept.
            If dFuzzy <= 0 Then
                dFuzzy = NativeMethods.GetDefaultFuzzyTolerance(pInFC)
            End If

            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    If FieldHelper.Exists(sOutFName) Then
                        sLastError = ResourceLoader.GetString(53983)
                        'The output dataset already exists!
                    Else
                        ' The worker receives the possibly substituted dFuzzy as its last
                        ' argument, after the two Boolean options.
                        Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                        'Checking for precondition to run '
                        pOutFC = FeatureClassBuilder.CleanDangles(pInFC, sOutFName, dDanglingTol, bClosestNode, bNearest, dFuzzy)
                    End If
                End If
            End If

            ' A worker that returns Nothing after both gates pass leaves sLastError empty, so
            ' 54021 is shown with no reason appended.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If


            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(11155), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Clean polylines"
    ''' <summary>
    ''' Passes pInFC to FeatureClassBuilder.CleanPolylines with dFuzzy unchanged, with no default
    ''' substitution as in CleanDangles. The worker also receives resources 58129 and 54199, a fixed
    ''' True, and the optional duplicates settings.
    ''' </summary>
    Public Function CleanPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, Optional ByVal sDuplicatesFName As String = "") As IFeatureClass

        Try

            Call NativeMethods.CloseOutput()

            Dim sProcName As String
            Dim sLastError As String
            Dim pOutFC As IFeatureClass
            Dim bStartEditing As Boolean
            Dim bShowWarnings As Boolean
            Dim pDuplicatesFC As IFeatureClass

            sProcName = ResourceLoader.GetString(9355)
            'Cleaning polylines
            sLastError = ""
            pOutFC = Nothing

            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sProcName, True)
                'One of more datasets/files are not defined
                Return Nothing
            End If

            ' A wrong type here shows 54502, not the 59613 used by the other polyline tools.
            If (NativeMethods.GetDatasetType(pInFC) <> ResourceLoader.GetString(9338)) Then
                '   String %1 is not a polyline featureclass
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54502), sProcName, True)
                Return Nothing
            End If


            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bStartEditing = NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                sLastError = ResourceLoader.GetString(53921)
            Else
                If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                    Call NativeMethods.ShowWarning(ResourceLoader.GetString(148))
                    sLastError = ResourceLoader.GetString(53962)
                Else
                    If FieldHelper.Exists(sOutFName) Then
                        sLastError = ResourceLoader.GetString(53983)
                        'The output dataset already exists!
                    Else
                        Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sProcName, True)
                        'Checking for precondition to run '
                        pDuplicatesFC = Nothing
                        ' A duplicates name that is empty or only spaces turns warnings off; the
                        ' untrimmed text is what the worker receives.
                        If Len(Trim(sDuplicatesFName)) = 0 Then
                            bShowWarnings = False
                        Else
                            ' An existing duplicates dataset records reason 58016, clears the name
                            ' and turns warnings off. Cleaning still proceeds, so that reason
                            ' appears only if the worker then returns Nothing.
                            If FieldHelper.Exists(sDuplicatesFName) Then
                                sLastError = ResourceLoader.GetString(58016)
                                'The optional output dataset of duplicates already exists
                                bShowWarnings = False
                                sDuplicatesFName = ""
                            Else
                                bShowWarnings = True
                            End If
                        End If
                        ' pDuplicatesFC goes in as Nothing and is not read again here; success
                        ' depends only on pOutFC.
                        pOutFC = FeatureClassBuilder.CleanPolylines(pInFC, sOutFName, ResourceLoader.GetString(58129), dFuzzy, ResourceLoader.GetString(54199), True, bShowWarnings, sDuplicatesFName, pDuplicatesFC)

                    End If
                End If
            End If

            ' Example: with an existing output name, the message reads 54021 followed by 53983. A
            ' reason recorded for the duplicates dataset is shown only if the worker was called
            ' and returned Nothing.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLastError, sProcName, True)
                'Failed
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If


            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sProcName, True)
            'Process completed successfully
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)

            Return pOutFC
        Catch ex As Exception
            ' Any exception ends the call with Nothing after 54021 with the exception text and the
            ' closing message 54036.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(9355), True)
            'Failed
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region


#End Region

End Class

End Namespace
