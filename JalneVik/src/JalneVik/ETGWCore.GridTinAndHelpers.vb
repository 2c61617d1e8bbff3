Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.Xml.XPath

Imports Microsoft.Win32

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI

Imports ETGWCommonApp
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessor

Imports App

Namespace JalneVik
    Partial Public Class ETGWCore

#Region "Tools menu functions"
        ''' <summary>
        ''' Validates inputs and the licence, then builds uniform points inside each input polygon.
        ''' Returns the new feature class, or Nothing when validation, licensing or the build fails.
        ''' </summary>
        Function UniformPointsInPolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                                     ByVal sAngleFrom As String, _
                                     Optional ByVal iNumberPoints As Integer = 0, Optional ByVal sNumberPointsField As String = "", _
                                     Optional ByVal dAngle As Double = 0.0, Optional ByVal sAngleField As String = "", Optional ByVal dMinDistanceToBoundary As Double = 0.0) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' The steps run in a fixed order: licence info set-up, input checks, the two licence
            ' gates, the output-path check, and only then the factory call. Every exit returns
            ' Nothing except a build whose factory result is not Nothing.
            Try
                ' This sits inside the Try, so a failure here returns Nothing like any other
                ' exception.
                NativeMethods.InitLicenseInfo()

                ' sProcName titles every message this tool posts, but the Catch block repeats the
                ' same text as a literal, so a rename must change both places.
                Dim sProcName As String = "Uniform points in polygons (tool)"
                Dim sErrMsg As String = String.Empty
                ' pOutFC stays Nothing unless the factory runs and returns a feature class. That
                ' Nothing is what later selects the failure messages.
                Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
                Dim LicenseStatus As Boolean

                ' A failed input check returns at once with one message. Unlike later failures, it
                ' posts neither the generic failure line nor the closing message 54036.
                If pInFC Is Nothing Then
                    DialogHelper.AddGenMessage("No input feature layer selected.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.GeometryType(pInFC) <> ResourceLoader.GetString(9171) Then
                    ' The geometry-type name from NativeMethods must equal resource string 9171.
                    ' Any other type stops the tool here, before any licence work.
                    DialogHelper.AddGenMessage("Input feature class geometry type must be Polygon.", sProcName, True)
                    Return Nothing
                ElseIf (sAngleFrom = "Fixed in degrees, Clockwise from North") Or (sAngleFrom = "Field") _
                    Or (sAngleFrom = "Fixed in degrees, Clockwise from East") Or (sAngleFrom = "Random") Then
                    'OK
                Else
                    ' sAngleFrom must match one of the four option strings exactly. For example,
                    ' "Random " with a trailing space lands here.
                    DialogHelper.AddGenMessage("Invalid point angles option.", sProcName, True)
                    Return Nothing
                End If
                ' Both inputs must be empty to fail here. A non-empty field name is accepted
                ' without checking that the field exists.
                If iNumberPoints = 0 And sNumberPointsField = "" Then
                    ' Example: iNumberPoints 0 with sNumberPointsField "Count" passes, and so does
                    ' iNumberPoints 5 with an empty field name. Only 0 together with "" stops.
                    DialogHelper.AddGenMessage("No number of points specified.", sProcName, True)
                    Return Nothing
                End If
                ' Only the "Field" option looks at sAngleField. For the other three options, the
                ' field name and dAngle reach the factory as given.
                If sAngleFrom = "Field" Then
                    If sAngleField = "" Then
                        ' An empty field name is fatal for the "Field" option, while a non-empty
                        ' name that FindField cannot locate is not.
                        DialogHelper.AddGenMessage("No angle field specified.", sProcName, True)
                        Return Nothing
                    End If
                    ' A field that exists zeroes dAngle so that only the field drives the angle. A
                    ' missing field is cleared instead, which leaves dAngle as the angle and does
                    ' not stop the run.
                    If pInFC.FindField(sAngleField) <> -1 Then
                        ' Example: with dAngle 30 and an existing field "Rot", the factory gets
                        ' 0.0 and "Rot". With "Rot" missing, it gets 30 and "".
                        dAngle = 0.0
                    Else
                        sAngleField = ""
                    End If

                End If
                ' Only the first failing check below reports its message. While the lookup-table
                ' sum differs from 10, the licence is re-initialised and the tool does not run, so
                ' pOutFC stays Nothing and the failure message carries sErrMsg.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    ' The re-initialisation is called with resource string 148. sErrMsg then
                    ' carries the extension-licence text into the failure line below.
                    LicenseStatus = NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No ArcGIS Image Analyst 3D Analyst, or Spatial Analyst extension license available."
                ElseIf Not KeyTable.IsLicenseValid(KeyTable.GetLicenseCode()) Then
                    ' This gate is reached only when the lookup-table sum equals 10. Here the
                    ' result of InitLicense is not kept, and the key check alone decides the
                    ' outcome.
                    NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No license available."
                ElseIf FieldHelper.PathExists(sOutFName) Then
                    ' This is checked after both licence gates, so a licence failure is reported
                    ' even when the output path also exists. No licence call is made on this
                    ' branch.
                    sErrMsg = "Output feature class already exist."
                Else
                    ' The start message goes out before the factory call, so it appears even when
                    ' the factory then returns Nothing or throws.
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54010), sProcName, True)
                    ' The factory receives an empty sAngleField when the named field was missing,
                    ' and dAngle is then used as given.
                    pOutFC = FeatureClassFactory.UniformPointsInPolygons(pInFC, sOutFName, sNumberPointsField, iNumberPoints, sAngleFrom, dAngle, sAngleField, dMinDistanceToBoundary)
                End If
                ' Nothing here covers three cases: a licence gate failed, the output existed, or
                ' the factory gave Nothing. sErrMsg is empty only in the last case.
                If pOutFC Is Nothing Then
                    DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & sErrMsg, sProcName, True)
                    ' Both outcomes post resource message 54036 after the result line, as does
                    ' an exception.
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                Else
                    ' On success, the caller gets the same object the factory returned, after the
                    ' two closing messages.
                    DialogHelper.AddGenMessage("Process completed successfully.", sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return pOutFC
                End If

            Catch ex As Exception
                ' ex.Message replaces sErrMsg here, so error text set before the exception is not
                ' shown.
                DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & ex.Message, "Uniform points in polygons (tool)", True)
                DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds a grid of polygons or points over pExtent. Cell sizes are passed through
        ''' unchecked, so a zero or negative size reaches the factory as given.
        ''' </summary>
        Function VectorGridExtent(ByVal sOutFName As String, ByVal sGridType As String, ByVal pExtent As ESRI.ArcGIS.Geometry.IEnvelope, ByVal dCellSizeX As Double, ByVal dCellSizeY As Double, _
                            Optional ByVal pOutSref As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' This follows the same gate sequence as the point tool. Only the grid type and the
            ' extent are validated before the licence work.
            Try
                NativeMethods.InitLicenseInfo()

                ' This title is also repeated as a literal in the Catch block.
                Dim sProcName As String = "Vector grid (extent)(tool)"
                Dim sErrMsg As String = String.Empty
                Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
                Dim LicenseStatus As Boolean
                ' sGridType must be exactly "Polygons" or "Points". Anything else stops the tool
                ' before any licence work.
                If sGridType <> "Polygons" And sGridType <> "Points" Then
                    ' Example: for "Points" the first test is True and the second False, so the
                    ' And gives False and the check passes. "Point" makes both tests True and
                    ' lands here.
                    DialogHelper.AddGenMessage("Invalid grid type.", sProcName, True)
                    Return Nothing
                ElseIf pExtent Is Nothing Then
                    ' The extent is tested only for Nothing. Any non-null envelope, whatever its
                    ' size, passes on to the factory.
                    DialogHelper.AddGenMessage("No extent input provided.", sProcName, True)
                    Return Nothing
                Else
                    'OK
                End If
                ' A sum other than 10 re-initialises the licence from resource 148 and skips the
                ' build. pOutFC then stays Nothing.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    LicenseStatus = NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No ArcGIS Image Analyst 3D Analyst, or Spatial Analyst extension license available."
                ElseIf Not KeyTable.IsLicenseValid(KeyTable.GetLicenseCode()) Then
                    ' The key gate runs only after the lookup-table sum has matched. On failure,
                    ' the generic licence text is set as the reason.
                    NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No license available."
                ElseIf FieldHelper.PathExists(sOutFName) Then
                    ' An existing output path is refused here, without any attempt to overwrite or
                    ' delete it.
                    sErrMsg = "Output feature class already exist."
                Else
                    ' The start message is posted only on the branch that actually builds.
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54010), sProcName, True)
                    ' The factory's argument order differs from this method's signature: the
                    ' extent and spatial reference come before the grid type. A Nothing pOutSref
                    ' is passed on as is.
                    pOutFC = FeatureClassFactory.VectorGridExtent(sOutFName, pExtent, pOutSref, sGridType, dCellSizeX, dCellSizeY)
                End If
                ' Both failure routes, a gate or a Nothing from the factory, meet here and post
                ' the same failure line with whatever sErrMsg holds.
                If pOutFC Is Nothing Then
                    DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & sErrMsg, sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                Else
                    DialogHelper.AddGenMessage("Process completed successfully.", sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return pOutFC
                End If

            Catch ex As Exception
                ' An exception after the start message still ends with the failure and closing
                ' messages, so the message log always closes.
                DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & ex.Message, "Vector grid (extent)(tool)", True)
                DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds a grid from a lower-left origin and a column and row count. Counts and cell sizes
        ''' are passed through unchecked.
        ''' </summary>
        Function VectorGridOrigin(ByVal sOutFName As String, ByVal sGridType As String, ByVal dLowerLeftX As Double, ByVal dLowerLeftY As Double, _
                            ByVal iNumColumns As Integer, ByVal iNumRows As Integer, _
                            ByVal dCellSizeX As Double, ByVal dCellSizeY As Double, Optional ByVal pOutSref As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' There is no input object to test here, so only the grid type is validated before the
            ' licence gates.
            Try
                NativeMethods.InitLicenseInfo()

                ' The title is repeated in the Catch block and must stay in step with it.
                Dim sProcName As String = "Vector Grid (Origin)(tool)"
                Dim sErrMsg As String = String.Empty
                Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
                Dim LicenseStatus As Boolean

                ' The same exact-match rule applies as in the extent tool. For example, "Polygon"
                ' without the "s" fails.
                If sGridType <> "Polygons" And sGridType <> "Points" Then
                    DialogHelper.AddGenMessage("Invalid grid type.", sProcName, True)
                    Return Nothing
                Else
                    'OK
                End If
                ' Failing this gate skips the build. The licence re-initialisation result is
                ' stored but decides nothing below.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    LicenseStatus = NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No ArcGIS Image Analyst 3D Analyst, or Spatial Analyst extension license available."
                ElseIf Not KeyTable.IsLicenseValid(KeyTable.GetLicenseCode()) Then
                    NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No license available."
                ElseIf FieldHelper.PathExists(sOutFName) Then
                    ' The path check comes last among the gates, so the output is never touched
                    ' when a licence check has failed.
                    sErrMsg = "Output feature class already exist."
                Else
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54010), sProcName, True)
                    ' The origin, counts and cell sizes pass unchanged. Together with the spatial
                    ' reference, they are all the factory gets for placing the grid.
                    pOutFC = FeatureClassFactory.VectorGridOrigin(sOutFName, pOutSref, sGridType, dLowerLeftX, dLowerLeftY, iNumColumns, iNumRows, dCellSizeX, dCellSizeY)
                End If
                ' sErrMsg is empty when the factory itself returned Nothing, so the failure line
                ' then ends with a bare line break.
                If pOutFC Is Nothing Then
                    DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & sErrMsg, sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                Else
                    DialogHelper.AddGenMessage("Process completed successfully.", sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return pOutFC
                End If

            Catch ex As Exception
                ' The failure title here is a literal copy of sProcName.
                DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & ex.Message, "Vector Grid (Origin)(tool)", True)
                DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End Try
        End Function

#End Region

#Region "Terrain menu functions"
        ''' <summary>
        ''' Only a null input is rejected here. Geometry type and the elevation field are left to
        ''' the builder.
        ''' </summary>
        Function BuildPolygonZTIN(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                                  ByVal sElevationField As String, Optional ByVal dLightAzimuth As Double = 315.0, Optional ByVal dLightAltitude As Double = 45.0) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' The same gate order applies as in the other tools, but the input checks stop at the
            ' null test.
            Try
                NativeMethods.InitLicenseInfo()

                Dim sProcName As String = "Build polygon ZTIN (tool)"
                Dim sErrMsg As String = String.Empty
                Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
                Dim LicenseStatus As Boolean

                ' A null input returns at once, without the closing message 54036.
                If pInFC Is Nothing Then
                    DialogHelper.AddGenMessage("No input feature layer selected.", sProcName, True)
                    Return Nothing
                End If
                ' The licence gates run only after the null check has passed.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    LicenseStatus = NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No ArcGIS Image Analyst 3D Analyst, or Spatial Analyst extension license available."
                ElseIf Not KeyTable.IsLicenseValid(KeyTable.GetLicenseCode()) Then
                    NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No license available."
                ElseIf FieldHelper.PathExists(sOutFName) Then
                    sErrMsg = "Output feature class already exist."
                Else
                    ' The start message precedes the builder call, which receives sErrMsg as its
                    ' last argument.
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54010), sProcName, True)
                    ' sErrMsg is handed to the builder along with the inputs.
                    pOutFC = AppPaths.BuildPolygonZTIN(pInFC, sOutFName, sElevationField, dLightAzimuth, dLightAltitude, sErrMsg)
                End If
                ' The failure line appends sErrMsg as it stands after the builder call.
                If pOutFC Is Nothing Then
                    DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & sErrMsg, sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                Else
                    DialogHelper.AddGenMessage("Process completed successfully.", sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return pOutFC
                End If
            Catch ex As Exception
                ' An exception from the builder arrives here, and its message replaces any text in
                ' sErrMsg.
                DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & ex.Message, "Build polygon ZTIN (tool)", True)
                DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Input must be a polygon feature class with triangular faces. The same three checks guard
        ''' contour and point-Z interpolation.
        ''' </summary>
        Function AnalyzeTIN(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                              ByVal sElevationField As String, _
                              Optional ByVal dLightAzimuth As Double = 315.0, Optional ByVal dLightAltitude As Double = 45.0) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' The three input checks form one ElseIf chain. Each test runs only when the earlier
            ' ones have passed, so the face test never sees a null or non-polygon class.
            Try
                NativeMethods.InitLicenseInfo()

                ' The Catch block repeats this title as a literal.
                Dim sProcName As String = "Analyze ZTIN (tool)"
                Dim sErrMsg As String = String.Empty
                Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
                Dim LicenseStatus As Boolean
                ' A null input is tested first so that GeometryType is never called on Nothing.
                If pInFC Is Nothing Then
                    DialogHelper.AddGenMessage("No input feature layer selected.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.GeometryType(pInFC) <> ResourceLoader.GetString(9171) Then
                    ' The geometry name is compared with resource string 9171, as in the other
                    ' polygon checks.
                    DialogHelper.AddGenMessage("Input feature class geometry type must be Polygon.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.FCHasTriangularFaces(pInFC) = False Then
                    ' Only a polygon class reaches the triangular-face test.
                    DialogHelper.AddGenMessage("Input feature class does not have triangular faces.", sProcName, True)
                    Return Nothing
                Else
                    'OK
                End If
                ' The licence gates follow the input checks, so input errors are reported even
                ' without a licence.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    LicenseStatus = NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No ArcGIS Image Analyst 3D Analyst, or Spatial Analyst extension license available."
                ElseIf Not KeyTable.IsLicenseValid(KeyTable.GetLicenseCode()) Then
                    NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No license available."
                ElseIf FieldHelper.PathExists(sOutFName) Then
                    sErrMsg = "Output feature class already exist."
                Else
                    ' The interpolator gets fixed flags and the light settings. sElevationField is
                    ' not among its arguments.
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54010), sProcName, True)
                    ' The output is Nothing on failure. sErrMsg stays empty on that path, so the
                    ' failure message gives no reason.
                    pOutFC = Interpolator.AnalyzeTIN(pInFC, sOutFName, True, True, True, True, dLightAzimuth, dLightAltitude, True, Nothing, False)
                End If
                ' This branch handles gate failures and a Nothing result from the interpolator
                ' alike.
                If pOutFC Is Nothing Then
                    DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & sErrMsg, sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                Else
                    DialogHelper.AddGenMessage("Process completed successfully.", sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return pOutFC
                End If
            Catch ex As Exception
                ' This exception route mirrors the other tools: a failure line with ex.Message,
                ' then message 54036.
                DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & ex.Message, "Analyze ZTIN (tool)", True)
                DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Contours are generated from dBase at steps of dInterval. Neither value is checked here,
        ''' so a zero interval reaches the interpolator unchanged.
        ''' </summary>
        Function InterpolateContours(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, _
                             ByVal dBase As Double, ByVal dInterval As Double, _
                             Optional ByVal bZContours As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' The input checks match AnalyzeTIN. Only the interpolator call and its arguments
            ' differ.
            Try
                NativeMethods.InitLicenseInfo()

                Dim sProcName As String = "Interpolate contours (tool)"
                Dim sErrMsg As String = String.Empty
                Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
                Dim LicenseStatus As Boolean

                ' The input must be non-null before either of the next two tests runs.
                If pInFC Is Nothing Then
                    DialogHelper.AddGenMessage("No input feature layer selected.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.GeometryType(pInFC) <> ResourceLoader.GetString(9171) Then
                    DialogHelper.AddGenMessage("Input feature class geometry type must be Polygon.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.FCHasTriangularFaces(pInFC) = False Then
                    DialogHelper.AddGenMessage("Input feature class does not have triangular faces.", sProcName, True)
                    Return Nothing
                Else
                    'OK
                End If
                ' A failed gate leaves pOutFC Nothing, and the failure branch below reports
                ' sErrMsg.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    LicenseStatus = NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No ArcGIS Image Analyst 3D Analyst, or Spatial Analyst extension license available."
                ElseIf Not KeyTable.IsLicenseValid(KeyTable.GetLicenseCode()) Then
                    NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No license available."
                ElseIf FieldHelper.PathExists(sOutFName) Then
                    sErrMsg = "Output feature class already exist."
                Else
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54010), sProcName, True)
                    ' dBase, dInterval and bZContours pass through unchanged. bZContours is False
                    ' unless the caller sets it.
                    pOutFC = Interpolator.InterpolateContours(pInFC, sOutFName, dBase, dInterval, bZContours)
                End If
                ' A Nothing result from the interpolator gives a failure line with an empty
                ' reason.
                If pOutFC Is Nothing Then
                    DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & sErrMsg, sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                Else
                    DialogHelper.AddGenMessage("Process completed successfully.", sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return pOutFC
                End If
            Catch ex As Exception
                ' The literal title here matches sProcName.
                DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & ex.Message, "Interpolate contours (tool)", True)
                DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' pInFC supplies the points and pTinFC the triangulated surface. pTinFC must pass the same
        ''' polygon and triangular-face checks as the TIN tools.
        ''' </summary>
        Function InterpolateZforPoints(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal pTinFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            ' Two inputs are validated in turn: the point class first, then the TIN class, each
            ' stopping at its first failed test.
            Try
                NativeMethods.InitLicenseInfo()

                ' This title has no "(tool)" suffix, unlike the other tools, and the Catch block
                ' repeats it.
                Dim sProcName As String = "Interpolate Z for points"
                Dim sErrMsg As String = String.Empty
                Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
                Dim LicenseStatus As Boolean

                ' The point class is checked before the TIN class, so a bad point input hides any
                ' problem with pTinFC.
                If pInFC Is Nothing Then
                    DialogHelper.AddGenMessage("No input feature layer selected.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.GeometryType(pInFC) <> ResourceLoader.GetString(16459) Then
                    ' The point class's geometry name must equal resource string 16459, not the
                    ' polygon resource used elsewhere.
                    DialogHelper.AddGenMessage("Input feature class geometry type must be Point.", sProcName, True)
                    Return Nothing
                ElseIf pTinFC Is Nothing Then
                    ' A null pTinFC gets the same text as a null pInFC, so the message does not
                    ' say which input was missing.
                    DialogHelper.AddGenMessage("No input feature layer selected.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.GeometryType(pTinFC) <> ResourceLoader.GetString(9171) Then
                    ' From here on, pTinFC goes through the same polygon and triangular-face tests
                    ' as the TIN tools.
                    DialogHelper.AddGenMessage("Input feature class geometry type must be Polygon.", sProcName, True)
                    Return Nothing
                ElseIf NativeMethods.FCHasTriangularFaces(pTinFC) = False Then
                    DialogHelper.AddGenMessage("Input feature class does not have triangular faces.", sProcName, True)
                    Return Nothing
                Else
                    'OK
                End If
                ' The licence gates run only once both inputs have passed.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    LicenseStatus = NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No ArcGIS Image Analyst 3D Analyst, or Spatial Analyst extension license available."
                ElseIf Not KeyTable.IsLicenseValid(KeyTable.GetLicenseCode()) Then
                    NativeMethods.InitLicense(ResourceLoader.GetString(148))
                    sErrMsg = "No license available."
                ElseIf FieldHelper.PathExists(sOutFName) Then
                    sErrMsg = "Output feature class already exist."
                Else
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54010), sProcName, True)
                    ' The points come first and the surface second, matching this method's own
                    ' parameter order.
                    pOutFC = Interpolator.InterpolateZforPoints(pInFC, pTinFC, sOutFName)
                End If
                If pOutFC Is Nothing Then
                    DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & sErrMsg, sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return Nothing
                Else
                    DialogHelper.AddGenMessage("Process completed successfully.", sProcName, True)
                    DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                    Return pOutFC
                End If
            Catch ex As Exception
                ' The exception message replaces sErrMsg in the failure line.
                DialogHelper.AddGenMessage("Failed to execute the tool." & vbNewLine & ex.Message, "Interpolate Z for points", True)
                DialogHelper.AddGenMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End Try
        End Function

#End Region

#Region "General functions"
        ''' <summary>
        ''' This wraps FieldHelper.GetFCFromPath and returns its result directly, with no checks or
        ''' messages of its own.
        ''' </summary>
        Public Function FeatureClassFromPath(ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Return FieldHelper.GetFCFromPath(sOutFName)
        End Function

        ''' <summary>
        ''' Picks the existence test by storage format. A file geodatabase uses its own test, and
        ''' every other format goes through the coverage test.
        ''' </summary>
        Function DoesFCExist(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Boolean
            ' The whole test sits in a Try, so any error changes the result rather than reaching
            ' the caller.
            Try
                ' The location string is derived from the class, and the format is derived from
                ' that string, so both lookups must succeed before any test runs.
                Dim sFCName As String = FieldHelper.GetFCLocation(pInFC)
                Dim sFFormat As String = FieldHelper.GetFCFormat(sFCName)
                If sFFormat = "File Geodatabase" Then
                    ' If the geodatabase test returns False, control falls through to the final
                    ' Return False.
                    If FieldHelper.GeoDBFCExist(sFCName) = True Then Return True
                ElseIf sFFormat = "ArcInfo Coverage" Then
                    ' The coverage test gets True as its second argument here and in the fallback
                    ' branch alike.
                    If FieldHelper.GeoDBCoverageExist(sFCName, True) = True Then Return True
                ElseIf FieldHelper.GeoDBCoverageExist(sFCName, True) = True Then
                    Return True
                End If
            Catch ex As Exception
                ' Any exception, including a failed location or format lookup, yields True, so the
                ' class is then treated as existing.
                Return True
            End Try
            ' This is reached only when the chosen existence test returned False.
            Return False
        End Function

        ''' <summary>
        ''' Deletes the dataset behind pInFC when the dataset allows deletion. Returns False for a
        ''' null input, for a dataset that refuses deletion, or when deletion throws.
        ''' </summary>
        Function DeleteFC(ByRef pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Boolean
            ' The variable is declared outside the Try so that the Finally block can reach it.
            Dim pFCDataset As ESRI.ArcGIS.Geodatabase.IDataset
            Try
                ' Returning from inside the Try still runs the Finally block.
                If pInFC Is Nothing Then Return False
                pFCDataset = CType(pInFC, ESRI.ArcGIS.Geodatabase.IDataset)
                ' CanDelete is read before Delete. A dataset that refuses deletion returns False
                ' without any message.
                If pFCDataset.CanDelete Then pFCDataset.Delete() Else Return False
                ' The caller's reference is left as it is, so it must not be used after a True
                ' result.
                Return True
            Catch
                ' The bare Catch turns any deletion error into False, and no message is posted.
                Return False
            Finally
                ' This clears only the local reference. The caller's ByRef variable keeps pointing
                ' at the deleted class.
                pFCDataset = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns "" for any type other than the three listed, after posting a message. Callers
        ''' must test for an empty name before using it.
        ''' </summary>
        Function GetTempFCName(ByVal sOutType As String) As String
            ' This title is used only for the rejection message.
            Dim sProcName As String = "Getting temp feature class name"

            ' Example: "Shapefile" passes, while "Personal Geodatabase" is rejected with the
            ' message below.
            If sOutType = "File Geodatabase" Or sOutType = "Shapefile" Or sOutType = "ArcInfo Coverage" Then
                'OK
            Else
                DialogHelper.AddGenMessage("Invalid output type. Only File Geodatabase, Shapefile and ArcInfo Coverage supported.", sProcName, True)
                ' The empty result is the only failure signal. No exception is raised.
                Return ""
            End If
            ' The second argument is always empty here, so callers cannot steer the name.
            Return FieldHelper.GetTempFCName(sOutType, "")
        End Function

        Function GetDefaultFuzzy(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Double
            ' The input is handed on unchecked, including Nothing.
            Return NativeMethods.GetDefaultFuzzyTolerance(pInFC)
        End Function

        ''' <summary>
        ''' A licence is returned only when LimitsDisabled is True. Otherwise nothing is returned,
        ''' and the check counts as passed.
        ''' </summary>
        Function ReleaseConcurrentLicense() As Boolean
            ' bCheckLic starts False, and each path inside the Try assigns it before it is tested.
            Dim bCheckLic As Boolean
            Try
                ' When LimitsDisabled is not True, ReturnLicense is not called at all.
                If SharedDefinitions.LimitsDisabled = True Then
                    bCheckLic = KeyTable.ReturnLicense()
                Else
                    bCheckLic = True
                End If
                ' A message is posted only when ReturnLicense itself reported False.
                If bCheckLic = False Then
                    ' The False argument marks this message the same way as the untitled closing
                    ' messages elsewhere.
                    DialogHelper.AddGenMessage("No concurrent license returned.", "Releasing license", False)
                End If
            Catch
                ' A failure here is only reported as a message and does not reach the caller.
                DialogHelper.AddGenMessage(Err.Description, "Releasing license", False)
            End Try
        End Function

        ''' <summary>
        ''' The target hint comes back through sForArcGIS. On an exception both the hint and the
        ''' version are empty.
        ''' </summary>
        Function ETGWVersion(ByRef sForArcGIS As String) As String
            ' The hint is fixed text. It does not depend on the stored version value.
            Try
                sForArcGIS = "Use 11.9.x for ArcGIS 11.9.x"
                ' The shared version value is returned as stored, with no formatting.
                Return gETGWVersion
            Catch ex As Exception
                ' The ByRef hint is cleared together with the empty return, so both values are
                ' empty after a failure.
                sForArcGIS = ""
                Return ""
            End Try
        End Function

#End Region

    End Class

End Namespace
