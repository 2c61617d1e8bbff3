Imports System.Text
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.ComponentModel.Design


Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Location


Imports App


Namespace JalneVik
Partial Public Class CYVOVOCore
#Region "BatchGeoprocessing"
    ''' <summary>
    ''' Builds a rectangle feature class from polygon, polyline, or the third geometry type named by
    ''' resource 54208. Returns the new class, or Nothing when the input, Offsets, edit-session or
    ''' name checks fail.
    ''' </summary>
    Public Function FeaturesToRectangles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal sAlignment As String = "") As IFeatureClass
        ' Every step, the checks included, runs inside this Try. Any exception from a helper ends
        ' in the Catch, which writes the 54021 failure line with the exception message, closes
        ' with 54036 and returns Nothing instead of passing the exception on.
        Try
            Dim sTitle As String
            Dim bFlag As Boolean
            Dim sShapeField As String
            Dim pOutFC As IFeatureClass
            Dim sMsg As String

            ' EnsureInitialized runs before any resource is read or any check is made. Each method
            ' in this region starts the same way, so keep it first when adding another.
            NativeMethods.EnsureInitialized()
            ' The title is read first so every early rejection below is shown under it.
            sTitle = ResourceLoader.GetString(28466)
            ' sMsg is set only by the three rejecting branches below. It becomes the reason
            ' appended to the 54021 failure line at the end.
            sMsg = String.Empty
            ' pOutFC starts as Nothing, so any path that does not reach the builder is reported as
            ' a failure by the final test.
            pOutFC = Nothing

            ' Input checks come before the Offsets and edit-session checks, so bad input is
            ' rejected without them.
            If pInFC Is Nothing Then
                ' This early rejection returns before the closing 54036 message is written. Only
                ' the exits after the checks write it.
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return Nothing
            End If

            ' GetGeometryType yields a type name that is compared as a string. With Or, all three
            ' calls run even after the first comparison matches. For example, a point class
            ' matches none of the three names and is rejected here.
            If Not (NativeMethods.GetGeometryType(pInFC) = "esriGeometryPolygon" Or NativeMethods.GetGeometryType(pInFC) = "esriGeometryPolyline" Or NativeMethods.GetGeometryType(pInFC) = ResourceLoader.GetString(54208)) Then
                DialogHelper.ShowProgress("Invalid Input Geometry Type", sTitle, True)
                Return Nothing
            End If

            ' An unrecognised alignment is reported but not fatal. It falls back to the same shape
            ' field as the first case.
            Select Case sAlignment
                ' Cases are tested in order, so if two of these resources held the same text, the
                ' first case would win and its shape field would be used.
                Case ResourceLoader.GetString(55589)
                    sShapeField = ResourceLoader.GetString(55550)
                Case ResourceLoader.GetString(55620)
                    sShapeField = ResourceLoader.GetString(55645)
                Case ResourceLoader.GetString(55654)
                    sShapeField = ResourceLoader.GetString(55671)
                Case Else
                    DialogHelper.ShowProgress("Invalid Alignment Type", sTitle, True)
                    sShapeField = ResourceLoader.GetString(55550)
            End Select

            ' When this sum of Offsets entries is not 10, nothing is built and 53921 becomes the
            ' failure reason. The edit-session and output-name checks are then never reached. The
            ' same check guards every command below.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                ' Worked example of the sum: entries 3, 2 and 2 at Offsets indexes 5, 2 and 9 give
                ' 2*3+2+2 = 10 and pass. Any other total leads here, and the builder is never
                ' called.
                bFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                ' This check is reached only when the Offsets sum passed. Its failure sets reason
                ' 53962 and leaves pOutFC as Nothing, so the final test reports failure.
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) = False Then
                ' Message 54010 is shown only on the one path that actually calls the builder,
                ' just before it runs.
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                ' The shape field chosen above is the only alignment-dependent argument. The type
                ' resources 54199 and 55801 are fixed.
                pOutFC = FeatureClassBuilder2.CreateFeatureClass(pInFC, sOutFName, ResourceLoader.GetString(54199), ResourceLoader.GetString(55801), sShapeField, 0)
            Else
                ' Reached when FieldHelper.Exists reports True for sOutFName. The builder is not
                ' called, and 53983 becomes the failure reason.
                sMsg = ResourceLoader.GetString(53983)
            End If

            ' Success is judged by the returned class alone. If the builder ran and returned
            ' Nothing, sMsg is still empty, so the failure line carries no reason.
            If pOutFC Is Nothing Then
                ' The failure line is resource 54021 followed directly by sMsg with no separator,
                ' so any spacing between them must come from the resource text.
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                ' 54036 is written with an empty title and False as the last argument. This
                ' happens on the failure path, the success path and in the Catch, and it closes
                ' the progress report.
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                ' Success is reported with 54127 under the same title as the earlier messages, and
                ' the new class is returned to the caller.
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' sTitle is declared inside the Try and is not in scope here, so title resource 28466
            ' is read again. The two IDs must stay the same for the messages to share one heading.
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(28466), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds lines from points using per-feature direction and distance fields. Only point classes
    ''' are accepted.
    ''' </summary>
    Public Function LinesFromPointDirDist(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDirField As String, ByVal sDistField As String, ByVal sDirType As String, ByVal sDirUnits As String) As IFeatureClass
        ' Follows the same order as FeaturesToRectangles: input checks, then the Offsets,
        ' edit-session and output-name checks, then a report that depends only on whether a class
        ' came back.
        Try
            Dim sTitle As String
            Dim bFlag As Boolean
            Dim pOutFC As IFeatureClass
            Dim sMsg As String

            NativeMethods.EnsureInitialized()
            ' Title 37734 is also read directly by the Catch below, which cannot see sTitle. Keep
            ' both IDs equal.
            sTitle = ResourceLoader.GetString(37734)
            sMsg = String.Empty
            pOutFC = Nothing

            If pInFC Is Nothing Then
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return Nothing
            End If

            ' Only the exact name esriGeometryPoint passes. Any other type name gets message 54276
            ' and an early return without the closing 54036 line.
            If NativeMethods.GetGeometryType(pInFC) <> "esriGeometryPoint" Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54276), sTitle, True)
                Return Nothing
            End If

            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                bFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) = False Then
                ' sDirType and sDirUnits go to the builder exactly as given. Unlike the side
                ' values in PointsAlongPolylines, this method does not check them against a list.
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                ' The distance field is passed before the direction field, the reverse of this
                ' method's own parameter order. Keep that pairing when changing either signature.
                pOutFC = FeatureClassBuilder2.LinesFromPointUsingDirectionAndDistance(pInFC, sOutFName, sDistField, sDirField, sDirType, sDirUnits)
            Else
                ' Same reason as in FeaturesToRectangles: when the output name is reported as
                ' existing, no line class is built.
                sMsg = ResourceLoader.GetString(53983)
            End If


            If pOutFC Is Nothing Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' As in the first method, the Catch uses the title resource directly because sTitle is
            ' scoped to the Try.
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(37734), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Places points along each polyline at dAlong on the chosen side, offset by dOffset, which
    ''' defaults to 0.
    ''' </summary>
    Public Function PointsAlongPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dAlong As Double, ByVal sSide As String, Optional ByVal dOffset As Double = 0.0) As IFeatureClass
        Try
            Dim sTitle As String
            Dim bFlag As Boolean
            Dim pOutFC As IFeatureClass
            Dim sMsg As String
            ' sSideRead holds the resolved side. After the check below, it is the only side value
            ' used in this method.
            Dim sSideRead As String

            NativeMethods.EnsureInitialized()
            ' Title 38171 is repeated in the Catch, so a change here must be made there as well.
            sTitle = ResourceLoader.GetString(38171)
            sMsg = String.Empty
            pOutFC = Nothing

            If pInFC Is Nothing Then
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return Nothing
            End If

            ' Only polylines are accepted. Polygons and points also fail here with message 54502,
            ' which CreateStationLines shares.
            If NativeMethods.GetGeometryType(pInFC) <> "esriGeometryPolyline" Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54502), sTitle, True)
                Return Nothing
            End If

            ' An unknown side is reported and replaced by the 55820 value rather than rejected.
            If sSide = ResourceLoader.GetString(55820) Or sSide = ResourceLoader.GetString(55829) Or sSide = ResourceLoader.GetString(55840) Then
                sSideRead = sSide
            Else
                ' The side check runs before the Offsets and edit-session checks. This warning can
                ' therefore appear even when nothing is built afterwards, and the method carries
                ' on instead of returning.
                DialogHelper.ShowProgress(ResourceLoader.GetString(55849), sTitle, True)
                sSideRead = ResourceLoader.GetString(55820)
            End If


            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                bFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) = False Then
                ' dAlong and dOffset reach the builder unchanged. This method checks neither, so a
                ' zero or negative distance is passed on as is.
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                ' sSideRead is passed, never the raw sSide, so the builder only receives one of
                ' the three accepted values.
                pOutFC = OutputBuilder.PointsAlongPolylinesAtDefinedDistanceAndOffset(pInFC, sOutFName, dAlong, sSideRead, dOffset)
            Else
                sMsg = ResourceLoader.GetString(53983)
            End If


            If pOutFC Is Nothing Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(38171), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds pie-shaped polygons from points. Each segment takes its distance, direction and angle
    ''' from the named fields.
    ''' </summary>
    Public Function PointsToPieSegments(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sDistField As String, ByVal sDirField As String, ByVal sAngleField As String, ByVal sDirType As String, ByVal sDirUnits As String) As IFeatureClass
        ' Same flow as LinesFromPointDirDist, with one extra field name for the segment angle.
        Try
            Dim sTitle As String
            Dim bFlag As Boolean
            Dim pOutFC As IFeatureClass
            Dim sMsg As String

            NativeMethods.EnsureInitialized()
            ' Title 55948 heads every message of this method. The Catch reads it again because
            ' sTitle is out of scope there.
            sTitle = ResourceLoader.GetString(55948)
            sMsg = String.Empty
            pOutFC = Nothing

            If pInFC Is Nothing Then
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return Nothing
            End If

            ' Shares the 54276 message with LinesFromPointDirDist, since both require point input.
            If NativeMethods.GetGeometryType(pInFC) <> "esriGeometryPoint" Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54276), sTitle, True)
                Return Nothing
            End If

            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                bFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) = False Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                ' The three field names go to the builder in this method's own parameter order:
                ' distance, direction, angle. None is checked here for existence or type.
                pOutFC = FeatureClassBuilder2.PointsToPolygonSegmentsUsingDirectionDistanceAndAngle(pInFC, sOutFName, sDistField, sDirField, sAngleField, sDirType, sDirUnits)
            Else
                sMsg = ResourceLoader.GetString(53983)
            End If


            If pOutFC Is Nothing Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(55948), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Uses the same generic CreateFeatureClass builder as FeaturesToRectangles. Only the type
    ''' resource 55993 differs, and the shape field is fixed at 55550.
    ''' </summary>
    Public Function PolygonsToEqualAreaCircles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Try
            Dim sTitle As String
            Dim bFlag As Boolean
            Dim pOutFC As IFeatureClass
            Dim sMsg As String

            NativeMethods.EnsureInitialized()
            ' Title 47866 is read again in the Catch, so keep the two in step.
            sTitle = ResourceLoader.GetString(47866)
            sMsg = String.Empty
            pOutFC = Nothing

            If pInFC Is Nothing Then
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return Nothing
            End If

            ' Message 54315 is shared with PolygonsToMaxInscribedCircles, which keeps the same
            ' polygon-only rule.
            If NativeMethods.GetGeometryType(pInFC) <> "esriGeometryPolygon" Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54315), sTitle, True)
                Return Nothing
            End If

            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                bFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) = False Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                pOutFC = FeatureClassBuilder2.CreateFeatureClass(pInFC, sOutFName, ResourceLoader.GetString(54199), ResourceLoader.GetString(55993), ResourceLoader.GetString(55550), 0)
            Else
                sMsg = ResourceLoader.GetString(53983)
            End If


            ' As in FeaturesToRectangles, a builder that returns Nothing is reported with an empty
            ' reason, since none of the rejecting branches ran.
            If pOutFC Is Nothing Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(47866), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds the largest inscribed circle for each polygon. Only polygon classes are accepted.
    ''' </summary>
    Public Function PolygonsToMaxInscribedCircles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Try
            Dim sTitle As String
            Dim bFlag As Boolean
            Dim pOutFC As IFeatureClass
            Dim sMsg As String

            NativeMethods.EnsureInitialized()
            ' Title 52281 is used for this method's messages and is also handed to the builder
            ' below.
            sTitle = ResourceLoader.GetString(52281)
            sMsg = String.Empty
            pOutFC = Nothing

            If pInFC Is Nothing Then
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return Nothing
            End If

            If NativeMethods.GetGeometryType(pInFC) <> "esriGeometryPolygon" Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54315), sTitle, True)
                Return Nothing
            End If

            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                bFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) = False Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                ' A different builder is used here. It receives sTitle and resource 54481 along
                ' with the input and output name, so it gets the same title that heads this
                ' method's own progress messages.
                pOutFC = LineRasterizer.MaxInscribedCircleFromPolygon(pInFC, sOutFName, sTitle, ResourceLoader.GetString(54481))
            Else
                sMsg = ResourceLoader.GetString(53983)
            End If


            If pOutFC Is Nothing Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(52281), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds station lines along each polyline every dStationDistance, on the chosen side, using
    ''' the given length mode.
    ''' </summary>
    Public Function CreateStationLines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dStationDistance As Double, ByVal sSide As String, ByVal sLengthFrom As String, Optional ByVal dLength As Double = 0.0) As IFeatureClass
        ' Values are checked in a fixed order: input, geometry, side, length mode and length, then
        ' the shared Offsets, edit-session and output-name checks. Among the value checks, only
        ' the length rule returns early.
        Try
            Dim sTitle As String
            Dim bFlag As Boolean
            Dim pOutFC As IFeatureClass
            Dim sMsg As String
            Dim sSideRead As String
            ' sLengthFromRead holds the resolved length mode. The length rule and the builder both
            ' use it, never the raw sLengthFrom.
            Dim sLengthFromRead As String

            NativeMethods.EnsureInitialized()
            sTitle = ResourceLoader.GetString(37141)
            sMsg = String.Empty
            pOutFC = Nothing

            If pInFC Is Nothing Then
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return Nothing
            End If

            If NativeMethods.GetGeometryType(pInFC) <> "esriGeometryPolyline" Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54502), sTitle, True)
                Return Nothing
            End If

            ' An unknown side falls back to 55820, as in PointsAlongPolylines.
            If sSide = ResourceLoader.GetString(55820) Or sSide = ResourceLoader.GetString(55829) Or sSide = ResourceLoader.GetString(55840) Then
                sSideRead = sSide
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(55849), sTitle, True)
                sSideRead = ResourceLoader.GetString(55820)
            End If

            ' An unknown length mode is reported and replaced by 56010, mirroring the side
            ' fallback above.
            If sLengthFrom = ResourceLoader.GetString(56010) Or sLengthFrom = ResourceLoader.GetString(56027) Or sLengthFrom = ResourceLoader.GetString(56044) Then
                ' With any of the three accepted modes, the caller's value is kept as given.
                sLengthFromRead = sLengthFrom
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(56061), sTitle, True)
                sLengthFromRead = ResourceLoader.GetString(56010)
            End If

            ' The positive-length rule applies whenever the resolved mode is 56010, fallback included.
            ' Zero or less, including the default dLength, aborts before any output is created.
            If sLengthFromRead = ResourceLoader.GetString(56010) Then
                If dLength <= 0.0 Then
                    ' Unlike the input rejections above, this exit writes the closing 54036
                    ' message but no 54021 failure line, and it returns before the Offsets check.
                    DialogHelper.ShowProgress("Invalid Offset Length", sTitle, True)
                    DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                End If
            End If

            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                bFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.Exists(sOutFName) = False Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                ' dLength is passed for every mode, including the two modes where it is not
                ' checked. dStationDistance is never checked in this method.
                pOutFC = BufferBuilder.StationLines(pInFC, sOutFName, dStationDistance, sSideRead, sLengthFromRead, dLength)
            Else
                sMsg = ResourceLoader.GetString(53983)
            End If


            If pOutFC Is Nothing Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(37141), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Clips every class in pFCArray with the polygon class pClipFC into sOutWorkSpace. Returns
    ''' True only when BatchOverlay reports success.
    ''' </summary>
    Public Function BatchClip(ByVal pFCArray() As IFeatureClass, ByVal pClipFC As IFeatureClass, ByVal sOutWorkSpace As String, Optional ByVal sSuffix As String = "", Optional ByVal dFuzzy As Double = 0.0) As Boolean
        Try
            Dim sTitle As String
            Dim pOutFC As IFeatureClass
            Dim bFlag As Boolean
            ' bMsgFlag takes Add_MessageInternal's result. bFlag is the return value here, so a
            ' True from that call must not land in bFlag and turn a failed check into a reported
            ' success.
            Dim bMsgFlag As Boolean
            Dim sMsg As String
            ' sFGDB receives the path derived from sOutWorkSpace just before the overlay runs.
            Dim sFGDB As String

            NativeMethods.EnsureInitialized()
            sTitle = ResourceLoader.GetString(21235)
            sMsg = String.Empty
            pOutFC = Nothing
            ' Starting False makes the Offsets and edit-session branches fall through to the
            ' failure report below.
            bFlag = False

            ' The clip class must exist and be a polygon class. Otherwise the method returns False
            ' before any overlay.
            If pClipFC Is Nothing Then
                ' The clip class is checked first. This return, like the geometry one below, skips
                ' the closing 54036 message.
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return False
            ElseIf NativeMethods.GetGeometryType(pClipFC) <> "esriGeometryPolygon" Then
                ' Message 56249 is specific to a clip class that is not a polygon. BatchErase uses
                ' 56331 for the same case.
                DialogHelper.ShowProgress(ResourceLoader.GetString(56249), sTitle, True)
                Return False
            End If

            ' Zero or a negative fuzzy value means the clip class's own XY tolerance, in map
            ' units, is used instead.
            If dFuzzy <= 0.0 Then dFuzzy = NativeMethods.GetXYToleranceInMapUnits(pClipFC)

            ' This check runs after dFuzzy is resolved, so GetXYToleranceInMapUnits is called even
            ' when the check then fails.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                bMsgFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                ' bFlag stays False on this branch, so the final test reports failure with reason
                ' 53962.
                sMsg = ResourceLoader.GetString(53962)
            Else
                ' No output-name check is made here, unlike the single-class methods. Output goes
                ' to sOutWorkSpace, with sSuffix and the resolved dFuzzy passed on to the overlay.
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                ' The file geodatabase path is derived from sOutWorkSpace and passed alongside it.
                sFGDB = FieldHelper.GetGDBasFGDBPath(sOutWorkSpace)
                ' Resource 56322 selects the clip operation. BatchErase makes the same call with
                ' 56406 instead.
                bFlag = FeatureMerger.BatchOverlay(pFCArray, pClipFC, sOutWorkSpace, dFuzzy, sSuffix, sFGDB, ResourceLoader.GetString(56322), False, Nothing)
            End If

            ' Rejected input, a failed check, or a failed overlay all produce the same False
            ' result.
            If bFlag = False Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                ' Both branches return bFlag. Only the progress messages differ, so the caller
                ' sees the same Boolean that BatchOverlay produced, or False from a failed check.
                Return bFlag
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return bFlag
            End If
        Catch ex As Exception
            ' Title 21235 is read again here because sTitle is scoped to the Try. The Catch
            ' returns False without rethrowing.
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(21235), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Erases the polygon class pEraseFC from every class in pFCArray. The flow matches BatchClip
    ''' except for the messages and the operation resource.
    ''' </summary>
    Public Function BatchErase(ByVal pFCArray() As IFeatureClass, ByVal pEraseFC As IFeatureClass, ByVal sOutWorkSpace As String, Optional ByVal sSuffix As String = "", Optional ByVal dFuzzy As Double = 0.0) As Boolean
        ' Same order as BatchClip: erase-class checks, fuzzy tolerance, the shared checks, then
        ' one BatchOverlay call.
        Try
            Dim sTitle As String
            Dim pOutFC As IFeatureClass
            Dim bFlag As Boolean
            Dim bMsgFlag As Boolean
            Dim sMsg As String
            Dim sFGDB As String

            NativeMethods.EnsureInitialized()
            ' Title 21052 is read again in the Catch, so the two IDs must match.
            sTitle = ResourceLoader.GetString(21052)
            sMsg = String.Empty
            pOutFC = Nothing
            bFlag = False

            If pEraseFC Is Nothing Then
                DialogHelper.ShowProgress("Input is Nothing", sTitle, True)
                Return False
            ElseIf NativeMethods.GetGeometryType(pEraseFC) <> "esriGeometryPolygon" Then
                ' A non-polygon erase class gets message 56331 and an early False, without the
                ' closing 54036 line.
                DialogHelper.ShowProgress(ResourceLoader.GetString(56331), sTitle, True)
                Return False
            End If

            ' As in BatchClip, zero or a negative value uses the erase class's XY tolerance in map
            ' units.
            If dFuzzy <= 0.0 Then dFuzzy = NativeMethods.GetXYToleranceInMapUnits(pEraseFC)

            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                ' As in BatchClip, bMsgFlag absorbs this result so that bFlag stays False and the
                ' failure is reported.
                bMsgFlag = NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53921)
            ElseIf KeyTable.Check_AllOpenMxdEditSessionStatus(KeyTable.GetUnCheckFunction()) = False Then
                NativeMethods.Add_MessageInternal("Output")
                sMsg = ResourceLoader.GetString(53962)
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54010), sTitle, True)
                sFGDB = FieldHelper.GetGDBasFGDBPath(sOutWorkSpace)
                ' Resource 56406 fills the same argument slot where BatchClip passes 56322. The
                ' trailing False and Nothing are the same as BatchClip's.
                bFlag = FeatureMerger.BatchOverlay(pFCArray, pEraseFC, sOutWorkSpace, dFuzzy, sSuffix, sFGDB, ResourceLoader.GetString(56406), False, Nothing)
            End If

            ' An overlay that returns False leaves sMsg empty here too, so the failure line
            ' carries no reason text.
            If bFlag = False Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + sMsg, sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return bFlag
            Else
                DialogHelper.ShowProgress(ResourceLoader.GetString(54127), sTitle, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Return bFlag
            End If
        Catch ex As Exception
            ' Any exception, including one from the tolerance lookup or the overlay, returns False
            ' under title 21052.
            DialogHelper.ShowProgress(ResourceLoader.GetString(54021) + ex.Message, ResourceLoader.GetString(21052), True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Return False
        End Try

    End Function

#End Region


End Class
End Namespace
