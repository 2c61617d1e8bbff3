' Six public jobs share one pattern: five take a polyline feature class and one builds a tile grid
' from an extent. Each job first calls NativeMethods.CheckForLicense and then checks its
' arguments, which are either rejected with Nothing or reset to a default. It then passes three
' gates in a fixed order: a weighted sum over LookupTables.Offsets, a key from KeyTable, and an
' existence check on the output name. Only then does it hand off to FeatureClassBuilder,
' PolygonSnapper or FeatureClassFactory. Progress and outcome go through
' DialogHelper.WriteToErrorLogS, and exceptions raised in a Try body become a logged Nothing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App
Namespace JalneVik
Partial Public Class ETGWCore

    ''' <summary>
    ''' Returns the new class written under sOutFName by FeatureClassBuilder.TSplineConversion, or
    ''' Nothing after logging why. Out-of-range settings are logged and replaced rather than
    ''' rejected, so a call with bad numbers can still succeed using defaults.
    ''' </summary>
    Public Function SmoothTSpline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal iSmoothness As Int16, ByVal iFreedom As Int16, ByVal sPolylinesType As String) As IFeatureClass
        Try
            ' This runs before sFn is assigned, so a license failure is reported only by the
            ' Catch, which looks up the function name on its own.
            NativeMethods.CheckForLicense()
            Dim sFn As String = ResourceLoader.sFunName(10360)
            ' sWhere receives the entry for whichever gate stopped the run. It stays empty when
            ' all gates pass but the conversion returns Nothing, and the failure entry is then
            ' logged with nothing appended.
            Dim sWhere As String = String.Empty
            Dim pOutputFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(53821), sFn, True)
                Return Nothing
            End If
            ' Only a class whose ID equals the 9338 entry goes on; any other class ends the call
            ' with Nothing.
            If NativeMethods.GetObjectClassID(pInFC) <> ResourceLoader.sFunName(9338) Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54502), sFn, True)
                Return Nothing
            End If
            ' The accepted range is 2 to 20 inclusive. For example, 25 or 1 is logged and becomes
            ' 3, while 20 passes unchanged.
            If iSmoothness < 2 Or iSmoothness > 20 Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(59197), sFn, True)
                iSmoothness = 3
            End If
            ' Freedom must lie in 3..10; a value of 2 or 11 is logged and replaced by 5.
            If iFreedom < 3 Or iFreedom > 10 Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(59306), sFn, True)
                iFreedom = 5
            End If

            ' The empty Then branch means the value is accepted. Anything other than the 60130 or
            ' 60145 entry is logged and becomes 60145, so bPolylines2Bezier ends up False for any
            ' unrecognised type.
            If sPolylinesType = ResourceLoader.sFunName(60130) Or sPolylinesType = ResourceLoader.sFunName(60145) Then
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60158), sFn, True)
                sPolylinesType = ResourceLoader.sFunName(60145)
            End If

            ' First gate: the sum of three LookupTables.Offsets entries, with Offsets(5) counted
            ' twice, must equal exactly 10. Any other total skips the conversion and records 53921
            ' as the reason.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bSetSuccessfully As Boolean = NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                sWhere = ResourceLoader.sFunName(53921)
            Else
                ' Second gate: the key from KeyTable.ReadKey must pass IsKeyValid, and a failure
                ' records 53962.
                If Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                    NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                    sWhere = ResourceLoader.sFunName(53962)
                Else
                    ' Third gate: when bCheckExistence reports sOutFName as present, no conversion
                    ' runs and 53983 is recorded.
                    If FieldHelper.bCheckExistence(sOutFName) = True Then
                        sWhere = ResourceLoader.sFunName(53983)
                    Else
                        ' The 54010 entry is written only after all three gates pass, just before
                        ' the builder is called.
                        DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54010), sFn, True)
                        Dim bPolylines2Bezier As Boolean
                        If sPolylinesType = ResourceLoader.sFunName(60130) Then bPolylines2Bezier = True Else bPolylines2Bezier = False
                        ' This call differs from the one in SmoothBezier in its third argument
                        ' (60267 here, 60282 there) and in sending iFreedom as the fifth argument;
                        ' the two trailing zeros are fixed.
                        pOutputFC = FeatureClassBuilder.TSplineConversion(pInFC, sOutFName, ResourceLoader.sFunName(60267), iSmoothness, iFreedom, bPolylines2Bezier, 0, 0)
                    End If
                End If
            End If

            ' Both outcomes write two entries: a status entry tagged with sFn (54021 plus sWhere,
            ' or 54127), then the closing 54036 entry with an empty name and False as the last
            ' argument.
            If pOutputFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & sWhere, sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54127), sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return pOutputFC
            End If

        Catch ex As Exception
            ' Any exception, including one raised by CheckForLicense, ends here as Nothing, after
            ' the 54021 entry with its message and the closing 54036 entry are written.
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & ex.Message, ResourceLoader.sFunName(10360), True)
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Follows SmoothTSpline step for step but has no freedom parameter. The same smoothness range,
    ''' polyline-type default and gates apply, and the work also goes to TSplineConversion.
    ''' </summary>
    Public Function SmoothBezier(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal iSmoothness As Int16, ByVal sPolylinesType As String) As IFeatureClass
        Try
            NativeMethods.CheckForLicense()
            Dim sFn As String = ResourceLoader.sFunName(10034)
            Dim sWhere As String = String.Empty
            Dim pOutputFC As IFeatureClass = Nothing
            If pInFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(53821), sFn, True)
                Return Nothing
            End If
            If NativeMethods.GetObjectClassID(pInFC) <> ResourceLoader.sFunName(9338) Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54502), sFn, True)

                Return Nothing
            End If
            ' For example, 0 is logged and becomes 3, and 21 likewise becomes 3.
            If iSmoothness < 2 Or iSmoothness > 20 Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(59197), sFn, True)
                iSmoothness = 3
            End If

            If sPolylinesType = ResourceLoader.sFunName(60130) Or sPolylinesType = ResourceLoader.sFunName(60145) Then
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60158), sFn, True)
                sPolylinesType = ResourceLoader.sFunName(60145)
            End If
            ' These are the same three gates in the same order as in SmoothTSpline, with the same
            ' reason entries.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bSetSuccessfully As Boolean = NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                sWhere = ResourceLoader.sFunName(53921)
            Else
                If Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                    NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                    sWhere = ResourceLoader.sFunName(53962)
                Else
                    If FieldHelper.bCheckExistence(sOutFName) = True Then
                        sWhere = ResourceLoader.sFunName(53983)
                    Else
                        DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54010), sFn, True)
                        Dim bPolylines2Bezier As Boolean
                        If sPolylinesType = ResourceLoader.sFunName(60130) Then bPolylines2Bezier = True Else bPolylines2Bezier = False
                        ' With no separate freedom argument, iSmoothness fills both slots; for
                        ' example, 8 is sent as 8 and 8. The second copy is therefore bounded by
                        ' 2..20 rather than by SmoothTSpline's 3..10.
                        pOutputFC = FeatureClassBuilder.TSplineConversion(pInFC, sOutFName, ResourceLoader.sFunName(60282), iSmoothness, iSmoothness, bPolylines2Bezier, 0, 0)
                    End If
                End If
            End If

            If pOutputFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & sWhere, sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54127), sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return pOutputFC
            End If

        Catch ex As Exception
            ' The Catch uses the 10034 lookup directly because sFn is declared inside Try and is
            ' not in scope here.
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & ex.Message, ResourceLoader.sFunName(10034), True)
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Sends the input polylines and a reference class to PolygonSnapper.FindEndsForPolylines.
    ''' dSnapTol, bVertex and bNearest pass through unchecked, and bSnapToZ can be cleared here but
    ''' is never set.
    ''' </summary>
    Public Function SnapPolylines(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sSnapWhat As String, Optional ByVal bVertex As Boolean = False, Optional ByVal bNearest As Boolean = False, Optional ByVal bSnapToZ As Boolean = False) As IFeatureClass
        Try
            NativeMethods.CheckForLicense()
            Dim sFn As String = ResourceLoader.sFunName(23054)
            Dim sWhere As String = String.Empty
            Dim pOutputFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(53821), sFn, True)
                Return Nothing
            End If

            ' A class ID mismatch here logs 59613, which is a different entry from the one the
            ' other polyline jobs use for the same check.
            If NativeMethods.GetObjectClassID(pInFC) <> ResourceLoader.sFunName(9338) Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(59613), sFn, True)

                Return Nothing
            End If
            ' pRefFC gets only a null check; unlike pInFC, its class ID is never compared.
            If pRefFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(53821), sFn, True)

                Return Nothing
            End If

            ' Three values are accepted; anything else is logged with 60295 and reset to 54558.
            If sSnapWhat = ResourceLoader.sFunName(54558) Or sSnapWhat = ResourceLoader.sFunName(54356) Or sSnapWhat = ResourceLoader.sFunName(59467) Then
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60295), sFn, True)
                sSnapWhat = ResourceLoader.sFunName(54558)
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bSetSuccessfully As Boolean = NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                sWhere = ResourceLoader.sFunName(53921)
            Else
                If Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                    NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                    sWhere = ResourceLoader.sFunName(53962)
                Else
                    If FieldHelper.bCheckExistence(sOutFName) = True Then
                        sWhere = ResourceLoader.sFunName(53983)
                    Else
                        DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54010), sFn, True)
                        Dim bToStartPt As Boolean
                        ' The lower-cased value is reduced to two outcomes for the snapper. A
                        ' match with 59587 becomes 54356 with bToStartPt True, a match with 59600
                        ' becomes 54356 with bToStartPt False, and every other value becomes 54558
                        ' with bToStartPt False.
                        If LCase(sSnapWhat) = ResourceLoader.sFunName(59587) Then
                            bToStartPt = True
                            sSnapWhat = ResourceLoader.sFunName(54356)
                        ElseIf LCase(sSnapWhat) = ResourceLoader.sFunName(59600) Then
                            bToStartPt = False
                            sSnapWhat = ResourceLoader.sFunName(54356)
                        Else
                            bToStartPt = False
                            sSnapWhat = ResourceLoader.sFunName(54558)
                        End If
                        ' Z snapping survives only when the reference class is Z-aware. A True
                        ' request against a class that is not Z-aware is dropped quietly, and the
                        ' call does not fail.
                        If NativeMethods.bHaveFC_ZAware(pRefFC) = False Then
                            bSnapToZ = False
                        End If
                        ' Only the reference class's Z-awareness is tested before this call; the
                        ' input class is handed over as validated above.
                        pOutputFC = PolygonSnapper.FindEndsForPolylines(pInFC, pRefFC, sOutFName, dSnapTol, bVertex, bNearest, bToStartPt, sSnapWhat, bSnapToZ)
                    End If
                End If
            End If

            ' A Nothing result here means either that a gate stopped the run, so sWhere is set, or
            ' that the snapper itself returned Nothing.
            If pOutputFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & sWhere, sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54127), sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return pOutputFC
            End If

        Catch ex As Exception
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & ex.Message, ResourceLoader.sFunName(23054), True)
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Calls FeatureClassBuilder.SplitPolylines and carries attributes according to updateRules.
    ''' Five option values are recognised, but only the 54356 one proceeds.
    ''' </summary>
    Public Function SplitPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sSplitOption As String, Optional ByVal dSplitTol As Double = Nothing, Optional ByVal updateRules As Dictionary(Of String, String) = Nothing) As IFeatureClass
        Try
            NativeMethods.CheckForLicense()
            Dim sFn As String = ResourceLoader.sFunName(36007)
            Dim sWhere As String = String.Empty
            Dim pOutputFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(53821), sFn, True)
                Return Nothing
            End If

            If NativeMethods.GetObjectClassID(pInFC) <> ResourceLoader.sFunName(9338) Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54502), sFn, True)
                Return Nothing
            End If
            ' A value outside the five recognised entries is logged with 60508, and a recognised
            ' value other than 54356 is logged with 60553. Both cases return Nothing before the
            ' gates are reached.
            If sSplitOption = ResourceLoader.sFunName(54356) Or sSplitOption = ResourceLoader.sFunName(60398) Or sSplitOption = ResourceLoader.sFunName(60429) Or sSplitOption = ResourceLoader.sFunName(60456) Or sSplitOption = ResourceLoader.sFunName(60479) Then
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60508), sFn, True)
                Return Nothing
            End If
            If sSplitOption <> ResourceLoader.sFunName(54356) Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60553), sFn, True)
                Return Nothing
            End If
            ' Any tolerance the caller supplies is discarded here, so the builder always receives
            ' 0.
            dSplitTol = 0
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bSetSuccessfully As Boolean = NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                sWhere = ResourceLoader.sFunName(53921)
            Else
                If Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                    NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                    sWhere = ResourceLoader.sFunName(53962)
                Else
                    If FieldHelper.bCheckExistence(sOutFName) = True Then
                        sWhere = ResourceLoader.sFunName(53983)
                    Else
                        DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54010), sFn, True)
                        ' With no rules supplied, each editable input field gets the 54756 rule
                        ' and fields that are not editable get none. Add throws on a repeated
                        ' name, and the Catch would turn that into Nothing.
                        If updateRules Is Nothing Then
                            updateRules = New Dictionary(Of String, String)()
                            Dim fields As IFields = pInFC.Fields
                            For i As Integer = 0 To fields.FieldCount - 1
                                Dim fld As IField = fields.Field(i)
                                If fld.Editable Then
                                    updateRules.Add(fld.Name, ResourceLoader.sFunName(54756))
                                End If
                            Next i
                        Else
                            ' The keys are copied into a list first, so overwriting values inside
                            ' the loop does not touch the collection being enumerated. Any value
                            ' other than 54756, 60646 or 60667 becomes 54756, and because the
                            ' dictionary is the caller's own object, the caller sees those
                            ' changes.
                            For Each key As String In New List(Of String)(updateRules.Keys)
                                Dim val As String = updateRules(key)
                                If val = ResourceLoader.sFunName(54756) Or val = ResourceLoader.sFunName(60646) Or val = ResourceLoader.sFunName(60667) Then
                                Else
                                    updateRules(key) = ResourceLoader.sFunName(54756)
                                End If
                            Next key
                        End If
                        ' fldPairs is passed in empty, and nothing in this method reads it after
                        ' the call.
                        Dim fldPairs As New Dictionary(Of String, String)()
                        pOutputFC = FeatureClassBuilder.SplitPolylines(pInFC, sOutFName, sSplitOption, dSplitTol, updateRules, fldPairs)
                    End If
                End If
            End If

            If pOutputFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & sWhere, sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54127), sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return pOutputFC
            End If

        Catch ex As Exception
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & ex.Message, ResourceLoader.sFunName(36007), True)
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Splits the input polylines against a second feature class through
    ''' FeatureClassBuilder.SplitPolylinesWithFeatureClass. Unlike SplitPolylines, there is no
    ''' option argument, and the tolerance reaches the builder as given.
    ''' </summary>
    Public Function SplitPolylinesWithFeatureClass(ByVal pInFC As IFeatureClass, ByVal pSplitFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal dSearchTol As Double = Nothing, Optional ByVal updateRules As Dictionary(Of String, String) = Nothing) As IFeatureClass
        Try
            NativeMethods.CheckForLicense()
            Dim sFn As String = ResourceLoader.sFunName(19590)
            Dim sWhere As String = String.Empty
            Dim pOutputFC As IFeatureClass = Nothing

            If pInFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(53821), sFn, True)
                Return Nothing
            End If

            If NativeMethods.GetObjectClassID(pInFC) <> ResourceLoader.sFunName(9338) Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54502), sFn, True)
                Return Nothing
            End If
            ' A missing split class logs 60678. When the split class's ID equals the 16459 entry,
            ' a tolerance of 0 is rejected with 60739; an omitted dSearchTol is also 0, since
            ' Nothing for a Double is 0. For any other split class, 0 is passed on.
            If pSplitFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60678), sFn, True)
                Return Nothing
            Else
                If NativeMethods.GetObjectClassID(pSplitFC) = ResourceLoader.sFunName(16459) Then
                    If dSearchTol = 0 Then
                        DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60739), sFn, True)
                        Return Nothing
                    End If
                End If
            End If
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bSetSuccessfully As Boolean = NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                sWhere = ResourceLoader.sFunName(53921)
            Else
                If Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                    NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                    sWhere = ResourceLoader.sFunName(53962)
                Else
                    If FieldHelper.bCheckExistence(sOutFName) = True Then
                        sWhere = ResourceLoader.sFunName(53983)
                    Else
                        DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54010), sFn, True)
                        ' Rules are normalised as in SplitPolylines: editable fields get 54756
                        ' when none are supplied, and unknown values in a supplied dictionary are
                        ' overwritten in place.
                        If updateRules Is Nothing Then
                            updateRules = New Dictionary(Of String, String)()
                            Dim fields As IFields = pInFC.Fields
                            For i As Integer = 0 To fields.FieldCount - 1
                                Dim fld As IField = fields.Field(i)
                                If fld.Editable Then
                                    updateRules.Add(fld.Name, ResourceLoader.sFunName(54756))
                                End If
                            Next i
                        Else
                            For Each key As String In New List(Of String)(updateRules.Keys)
                                Dim val As String = updateRules(key)
                                If val = ResourceLoader.sFunName(54756) Or val = ResourceLoader.sFunName(60646) Or val = ResourceLoader.sFunName(60667) Then
                                Else
                                    updateRules(key) = ResourceLoader.sFunName(54756)
                                End If
                            Next key
                        End If
                        Dim fldPairs As New Dictionary(Of String, String)()
                        ' dSearchTol arrives here unchanged, unlike dSplitTol in SplitPolylines,
                        ' which is always zeroed.
                        pOutputFC = FeatureClassBuilder.SplitPolylinesWithFeatureClass(pInFC, pSplitFC, sOutFName, dSearchTol, updateRules, fldPairs)
                    End If
                End If
            End If

            ' The outcome logging matches the other jobs, so the caller learns the result only
            ' from the return value and the log.
            If pOutputFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & sWhere, sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54127), sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return pOutputFC
            End If

        Catch ex As Exception
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & ex.Message, ResourceLoader.sFunName(19590), True)
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds a tile grid over pExtent with FeatureClassFactory.CreateTilesFCFromExtent. Because
    ''' there is no input class, there are no null or class ID checks on one. An unrecognised shape
    ''' type or size meaning makes the call return Nothing, while an unknown orientation falls back
    ''' to 59712.
    ''' </summary>
    Public Function CreateTilesExtent(ByVal sOutFName As String, ByVal sShapeType As String, ByVal pExtent As IEnvelope, ByVal sSizeRepresents As String, ByVal dSize As Double, ByVal sOrientation As String, Optional ByVal pOutSref As ISpatialReference = Nothing) As IFeatureClass
        Try
            NativeMethods.CheckForLicense()
            Dim sFn As String = ResourceLoader.sFunName(46870)
            Dim sWhere As String = String.Empty
            Dim pOutputFC As IFeatureClass = Nothing
            ' Three shape types are accepted; any other is logged with 60920 and returns Nothing.
            If sShapeType = ResourceLoader.sFunName(60875) Or sShapeType = ResourceLoader.sFunName(60890) Or sShapeType = ResourceLoader.sFunName(60903) Then
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60920), sFn, True)
                Return Nothing
            End If

            ' pExtent only has to be present; its size and dSize reach the factory without range
            ' checks.
            If pExtent Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(60961), sFn, True)
                Return Nothing
            End If

            ' sSizeRepresents must match one of three entries, and an unknown value is rejected
            ' with 57694.
            If sSizeRepresents = ResourceLoader.sFunName(57645) Or sSizeRepresents = ResourceLoader.sFunName(57664) Or sSizeRepresents = ResourceLoader.sFunName(57685) Then
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(57694), sFn, True)
                Return Nothing
            End If
            ' Orientation is the only tiling argument that gets a default instead of being
            ' rejected.
            If sOrientation = ResourceLoader.sFunName(59712) Or sOrientation = ResourceLoader.sFunName(61018) Then
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(61031), sFn, True)
                sOrientation = ResourceLoader.sFunName(59712)
            End If


            ' The same three gates run here even though no input class is involved, and the
            ' output-name check still applies.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bSetSuccessfully As Boolean = NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                sWhere = ResourceLoader.sFunName(53921)
            Else
                If Not KeyTable.IsKeyValid(KeyTable.ReadKey()) Then
                    NativeMethods.GetSelectedLayersFromTOC(ResourceLoader.sFunName(148))
                    sWhere = ResourceLoader.sFunName(53962)
                Else
                    If FieldHelper.bCheckExistence(sOutFName) = True Then
                        sWhere = ResourceLoader.sFunName(53983)
                    Else
                        DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54010), sFn, True)
                        ' The factory takes its arguments in a different order from this method's
                        ' signature: name, extent, spatial reference, shape type, orientation,
                        ' size, then what the size represents. pOutSref is Nothing when omitted
                        ' and is passed on as it is.
                        pOutputFC = FeatureClassFactory.CreateTilesFCFromExtent(sOutFName, pExtent, pOutSref, sShapeType, sOrientation, dSize, sSizeRepresents)
                    End If
                End If
            End If

            If pOutputFC Is Nothing Then
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & sWhere, sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return Nothing
            Else
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54127), sFn, True)
                DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
                Return pOutputFC
            End If

        Catch ex As Exception
            ' As in the other jobs, the name comes from its own lookup, and the 54036 entry still
            ' closes the log before Nothing is returned.
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54021) & ex.Message, ResourceLoader.sFunName(46870), True)
            DialogHelper.WriteToErrorLogS(ResourceLoader.sFunName(54036), "", False)
            Return Nothing
        End Try

    End Function

End Class
End Namespace
