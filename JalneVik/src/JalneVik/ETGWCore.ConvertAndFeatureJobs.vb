' Wraps a set of geometry conversion and feature-class jobs in one shared sequence. Each public
' function calls NativeMethods.Initialize and validates its inputs. It then passes a three-stage
' gate and only after that hands the work to FeatureClassBuilder2, BufferBuilder, FieldHelper or
' FeatureExporter. Outcomes go through DialogHelper.ReportError using resource string ids: 54010
' before the work, 54127 on success or 54021 on failure, and 54036 as a closing message on every
' path that gets past input validation. Each function catches any Exception and returns Nothing,
' so callers must test the returned IFeatureClass rather than expect an exception.
Imports System.Data
Imports System.Data.OleDb
Imports System.Text
Imports System.Math
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.esriSystem

Imports Microsoft.Win32
Imports System.Xml.XPath

Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.AnalysisTools
Imports System.Runtime.InteropServices.Marshal

Imports App

Namespace JalneVik
Partial Public Class ETGWCore

#Region "convert module"
    ''' <summary>
    ''' Produces a new class named sOutFName from FeatureClassBuilder2.ConvertPolygonToPolyline, or
    ''' Nothing. The input must report geometry type string 9171, which is also one of the types
    ''' CreateFeatureClass accepts.
    ''' </summary>
    Public Function PolygonToPolyline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            ' Initialize runs inside Try, so an exception from it takes the same Catch path as a
            ' failure anywhere later in the function.
            NativeMethods.Initialize()

            ' sProcName is the title argument for every report in the Try block. The Catch block
            ' reads id 12370 again because variables declared inside Try are out of scope in
            ' Catch.
            Dim sProcName As String = ResourceLoader.GetString(12370)
            ' sToolName starts empty and only a failed gate sets it, so the failure message names
            ' the gate that stopped the job. When the builder itself returns Nothing, the message
            ' is bare 54021.
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            ' The null check runs before GetGeoType so that call never receives Nothing. These
            ' early returns skip the closing message 54036 that later paths report.
            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            ElseIf NativeMethods.GetGeoType(pInFC) <> ResourceLoader.GetString(9171) Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54315), sProcName, True)
                Return Nothing
            End If

            ' First gate: a sum over three LookupTables.Offsets entries must equal 10. For
            ' example, entries 3, 2 and 2 give 2*3+2+2 = 10 and pass, while 4, 2 and 2 give 12 and
            ' fail. On failure, message 148 is shown, sToolName gets 53921, and the builder is
            ' skipped, leaving pOutFC Nothing.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                ' Message 54010 is reported and the builder called only when all three gates pass.
                ' From here, the builder's return value alone decides which branch below runs.
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                pOutFC = FeatureClassBuilder2.ConvertPolygonToPolyline(pInFC, sOutFName, ResourceLoader.GetString(54199))
            End If

            ' Every gate failure and a Nothing from the builder end up here, so one pair of
            ' messages covers both cases. A non-Nothing class is returned to the caller as built.
            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                ' The closing message 54036 goes out with an empty title and a False flag, unlike
                ' the titled messages before it. The success branch sends the same closing call.
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' Any exception, whether from the checks or the conversion, returns Nothing like a
            ' failed check, after its message and the closing message 54036 are reported.
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(12370), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow as PolygonToPolyline under process name 43786, but the input must
    ''' report geometry type 9338 and the builder receives one extra argument.
    ''' </summary>
    Public Function PolylineToMultipoint(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(43786)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            ElseIf NativeMethods.GetGeoType(pInFC) <> ResourceLoader.GetString(9338) Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54502), sProcName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                ' Unlike the call in PolygonToPolyline, this builder call passes an empty string
                ' as a fourth argument after resource string 54199.
                pOutFC = FeatureClassBuilder2.ConvertPolylineToMultipoint(pInFC, sOutFName, ResourceLoader.GetString(54199), "")
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' The title is read again from id 43786 because sProcName is out of scope in Catch.
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(43786), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Creates points from the input through FeatureClassBuilder2.FeatureVerticesToPoints. Option
    ''' validation runs before the gate, so a bad option returns Nothing without the closing message
    ''' 54036.
    ''' </summary>
    Public Function PolylineToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, Optional ByVal bAngle As Boolean = False, Optional ByVal sAng As String = "From", Optional ByVal bDuplicates As Boolean = False, Optional ByVal bPos As Boolean = False, Optional ByVal bKeepZM As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(12567)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            ElseIf NativeMethods.GetGeoType(pInFC) <> ResourceLoader.GetString(9338) Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54502), sProcName, True)
                Return Nothing
            End If

            ' sOption must equal resource string 54356, 54545 or 54558. The empty Then branch lets
            ' a match fall through, and anything else reports 54411. Because Or does not
            ' short-circuit, all three lookups run even after the first one matches.
            If sOption = ResourceLoader.GetString(54356) Or _
            sOption = ResourceLoader.GetString(54545) Or _
            sOption = ResourceLoader.GetString(54558) Then
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54411), sProcName, True)
                Return Nothing
            End If

            ' The direction string is checked only when bAngle is True. sAng must then equal 54567
            ' or 54576, otherwise 54581 is reported and the job stops.
            If bAngle Then
                If sAng = ResourceLoader.GetString(54567) Or _
                sAng = ResourceLoader.GetString(54576) Then
                Else
                    Call DialogHelper.ReportError(ResourceLoader.GetString(54581), sProcName, True)
                    Return Nothing
                End If
            Else
                ' With bAngle False, the caller's sAng, including its default "From", is replaced
                ' by string 54642, so the builder never receives an unchecked direction value.
                sAng = ResourceLoader.GetString(54642)
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                ' All option values reach the builder unchanged except sAng, which the step above
                ' may have replaced.
                pOutFC = FeatureClassBuilder2.FeatureVerticesToPoints(pInFC, sOutFName, sOption, bAngle, sAng, bDuplicates, bPos, bKeepZM)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(12567), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds a polygon class from an input of type 9338, passing bForce and dTol (default 0.0)
    ''' straight to the builder. dTol is not range-checked here, so any value, negative included,
    ''' reaches ConvertPolylineToPolygon as given.
    ''' </summary>
    Public Function PolylinesToPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal bForce As Boolean = False, Optional ByVal dTol As Double = 0.0#) As IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(26134)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing

            ElseIf NativeMethods.GetGeoType(pInFC) <> ResourceLoader.GetString(9338) Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54502), sProcName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                ' The third argument to ConvertPolylineToPolygon is always True when called from
                ' this function.
                pOutFC = FeatureClassBuilder2.ConvertPolylineToPolygon(pInFC, sOutFName, True, bForce, dTol)
            End If

            ' There is no Else here: the failure branch returns, so the success messages after End
            ' If run only for a non-Nothing class. The result is the same as the If/Else form used
            ' elsewhere.
            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            End If
            Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return pOutFC

        Catch ex As Exception
            ' The title comes from id 26134 again, since sProcName is not visible in Catch.
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(26134), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Passes sZFieldName and the bM flag to FeatureClassBuilder2.ConvertShapeToShapeZ. Only a
    ''' Nothing input is rejected before the gate; neither the geometry type nor whether sZFieldName
    ''' exists among the input's fields is checked here.
    ''' </summary>
    Public Function ShapeToShapeZ(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sZFieldName As String, Optional ByVal bM As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(32443)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                ' String 54199 is the same argument given to the polygon, multipoint and
                ' FixGeometry builder calls.
                pOutFC = FeatureClassBuilder2.ConvertShapeToShapeZ(pInFC, sOutFName, ResourceLoader.GetString(54199), sZFieldName, bM)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' The Catch title is id 32443 again because sProcName is out of scope in Catch.
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(32443), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

#End Region

#Region "127 features module"
    ''' <summary>
    ''' Delegates to BufferBuilder.ClosestFeatureDistance with dSearchTol as given. Zero or negative
    ''' tolerances are not rejected here; only a Nothing input stops the job before the gate.
    ''' </summary>
    Public Function ClosestFeatureDistance(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dSearchTol As Double) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(48969)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                ' The call receives no resource strings, only the input class, output name and
                ' tolerance.
                pOutFC = BufferBuilder.ClosestFeatureDistance(pInFC, sOutFName, dSearchTol)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(48969), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Creates a class from a schema rather than from an input feature class, so there is no input
    ''' null check. The geometry type string is validated instead.
    ''' </summary>
    Public Function CreateFeatureClass(ByVal sOutFName As String, ByVal sGeometryType As String, ByVal pOutputSRef As ISpatialReference, Optional ByVal bZ As Boolean = False, Optional ByVal bM As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(54647)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            ' The accepted types are 9171 and 9338, the same ids the conversion functions test
            ' inputs against, plus 16459 and 54208. Anything else reports 54696 and returns
            ' Nothing before the gate.
            If sGeometryType = ResourceLoader.GetString(9171) Or _
                        sGeometryType = ResourceLoader.GetString(9338) Or _
                        sGeometryType = ResourceLoader.GetString(16459) Or _
                        sGeometryType = ResourceLoader.GetString(54208) Then
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54696), sProcName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)

                ' The schema argument is string 54745 and the last argument is Nothing.
                ' pOutputSRef, bZ and bM pass through unchecked, so a Nothing spatial reference
                ' reaches CreateFCUsingSchema as is.
                pOutFC = FieldHelper.CreateFCUsingSchema(sOutFName, ResourceLoader.GetString(54745), sGeometryType, pOutputSRef, ResourceLoader.GetString(54199), bZ, bM, Nothing)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(54647), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Builds a dictionary from the input's field list and passes it, with a second empty
    ''' dictionary, to FeatureExporter.MultipartToSinglepart. Like the jobs below it, it checks only
    ''' that the input is not Nothing.
    ''' </summary>
    Public Function ExplodeMultiPart(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(40512)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            End If

            Dim iFC As Int32
            Dim pFld As IField
            Dim pFlds As IFields

            ' Keys are the names of editable fields only, and each maps to the same value string
            ' 54756. Dictionary.Add throws on a repeated key, which would end the job through the
            ' Catch block.
            Dim pOrgAttribDict As New Dictionary(Of String, String)
            pFlds = pInFC.Fields
            ' Field indexes run from 0 to FieldCount - 1, so a field list with no editable fields
            ' leaves the dictionary empty but still reaches the exporter.
            For iFC = 0 To pFlds.FieldCount - 1
                pFld = pFlds.Field(iFC)
                If pFld.Editable Then pOrgAttribDict.Add(pFld.Name, ResourceLoader.GetString(54756))
            Next iFC

            ' Both dictionaries are filled before the gate, so this work is done even when a gate
            ' later stops the job.
            Dim pNewGeomDict As New Dictionary(Of String, String)

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                ' Besides the two dictionaries, the exporter receives strings 54765, 54199 and
                ' 54816, then False, Nothing, False and False, in that order.
                pOutFC = FeatureExporter.MultipartToSinglepart(pInFC, sOutFName, ResourceLoader.GetString(54765), ResourceLoader.GetString(54199), pOrgAttribDict, pNewGeomDict, ResourceLoader.GetString(54816), False, Nothing, False, False)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' The title is id 40512 again because sProcName is not in scope in Catch.
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(40512), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Passes the input to FeatureClassBuilder2.FixInvalidPolygons along with string 54199. The
    ''' input's geometry type is not checked here, so any non-Nothing class goes on to the gate.
    ''' </summary>
    Public Function FixGeometry(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(42041)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                pOutFC = FeatureClassBuilder2.FixInvalidPolygons(pInFC, sOutFName, ResourceLoader.GetString(54199))
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' The title is read again from id 42041, since Try-block locals are out of scope in
            ' Catch.
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(42041), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Passes dDeltaX and dDeltaY to BufferBuilder.MoveFeatures along with string 54851. The two
    ''' further numeric arguments are fixed at 0.0 and the last at Nothing, so callers control only
    ''' the two offsets.
    ''' </summary>
    Public Function MoveShapes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDeltaX As Double, ByVal dDeltaY As Double) As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            NativeMethods.Initialize()

            Dim sProcName As String = ResourceLoader.GetString(49469)
            Dim sToolName As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            Dim bResult As Boolean

            If pInFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(53821), sProcName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bResult = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValidKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                sToolName = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.IsInvalidOutputName(sOutFName) Then
                sToolName = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54010), sProcName, True)
                ' Zero offsets are not rejected: a call with dDeltaX = 0 and dDeltaY = 0 still
                ' passes the gate and runs MoveFeatures.
                pOutFC = BufferBuilder.MoveFeatures(pInFC, sOutFName, ResourceLoader.GetString(54851), dDeltaX, dDeltaY, 0.0#, 0.0#, Nothing)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & sToolName, sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return Nothing

            Else
                Call DialogHelper.ReportError(ResourceLoader.GetString(54127), sProcName, True)
                Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' The title is id 49469 again because sProcName is out of scope in Catch, and
            ' ex.Message takes the place that sToolName fills in the failure branch.
            Call DialogHelper.ReportError(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(49469), True)
            Call DialogHelper.ReportError(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try

    End Function
#End Region

End Class
End Namespace
