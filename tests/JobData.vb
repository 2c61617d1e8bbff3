Imports System.IO
Imports App
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports Xunit

''' <summary>
''' Small data for the job tests: shapefiles made in a temp folder of their own, and their rows read back;
''' and the answer to the modal forms a job shows.
''' </summary>
Friend Module JobData

    Friend Const Pt As esriGeometryType = esriGeometryType.esriGeometryPoint
    Friend Const Ln As esriGeometryType = esriGeometryType.esriGeometryPolyline
    Friend Const Pg As esriGeometryType = esriGeometryType.esriGeometryPolygon
    Friend Const MPt As esriGeometryType = esriGeometryType.esriGeometryMultipoint

    ''' <summary>A new empty folder under the temp folder.</summary>
    Friend Function NewFolder(ByVal sPrefix As String) As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), sPrefix & "_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' A class at sPath of eType with the fields sFields ("NAME:S,H:D"); one row a feature: its vertex
    ''' list (x1, y1, x2, y2... or x, y, z triples when bZ) then its field values.
    ''' </summary>
    Friend Function MakeClass(ByVal sPath As String, ByVal eType As esriGeometryType, ByVal sFields As String, ByVal bZ As Boolean, ParamArray ByVal rows As Object()()) As IFeatureClass
        Dim n As Integer = If(bZ, 3, 2)
        Dim shapes = rows.Select(Function(r)
                                     Dim c As Double() = CType(r(0), Double())
                                     Dim pts = Enumerable.Range(0, c.Length \ n).Select(Function(k) FeatureClassBuilder2.NewPoint(c(n * k), c(n * k + 1), If(bZ, c(n * k + 2), Double.NaN)))
                                     Return New Object() {FeatureClassBuilder2.Rebuild(pts, eType, If(bZ, Function(p As IPoint) p.Z, Nothing))}.Concat(r.Skip(1)).ToArray()
                                 End Function)
        Return FeatureClassBuilder2.WriteShapes(sPath, eType, New UnknownCoordinateSystem, sFields, shapes.ToList(), bZ)
    End Function

    Private ReadOnly m_Utm As New Lazy(Of ISpatialReference)(Function() ReferenceOf("PROJCS[""WGS_1984_UTM_Zone_33N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",15.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]"))
    Private ReadOnly m_Feet As New Lazy(Of ISpatialReference)(Function() ReferenceOf("PROJCS[""NAD_1983_StatePlane_New_York_Long_Island_FIPS_3104_Feet"",GEOGCS[""GCS_North_American_1983"",DATUM[""D_North_American_1983"",SPHEROID[""GRS_1980"",6378137.0,298.257222101]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Lambert_Conformal_Conic""],PARAMETER[""False_Easting"",984250.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",-74.0],PARAMETER[""Standard_Parallel_1"",41.0333333333333],PARAMETER[""Standard_Parallel_2"",40.6666666666667],PARAMETER[""Latitude_Of_Origin"",40.1666666666667],UNIT[""US survey foot"",0.304800609601219]]"))
    Private ReadOnly m_Wgs As New Lazy(Of ISpatialReference)(Function() ReferenceOf("GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]"))

    ''' <summary>WGS 84 / UTM zone 33N and WGS 84, as layers with gdal's .prj hand them out.</summary>
    Friend ReadOnly Property Utm33N As ISpatialReference
        Get
            Return m_Utm.Value
        End Get
    End Property
    Friend ReadOnly Property Wgs84 As ISpatialReference
        Get
            Return m_Wgs.Value
        End Get
    End Property

    ''' <summary>NAD83 / New York Long Island in US feet (EPSG:2263), as gdal writes its .prj.</summary>
    Friend ReadOnly Property LongIsland As ISpatialReference
        Get
            Return m_Feet.Value
        End Get
    End Property

    ''' <summary>The reference of a layer whose .prj holds the text given.</summary>
    Friend Function ReferenceOf(ByVal sPrj As String) As ISpatialReference
        Dim sFolder As String = NewFolder("prj")
        Dim options As New NetTopologySuite.IO.Esri.Shapefiles.Writers.ShapefileWriterOptions(NetTopologySuite.IO.Esri.ShapeType.Point, New NetTopologySuite.IO.Esri.Dbf.Fields.DbfField() {New NetTopologySuite.IO.Esri.Dbf.Fields.DbfNumericInt32Field("ID")}) With {.Projection = sPrj}
        Using writer = NetTopologySuite.IO.Esri.Shapefile.OpenWrite(Path.Combine(sFolder, "r.shp"), options)
            writer.Geometry = New NetTopologySuite.Geometries.Point(0, 0)
            writer.Write()
        End Using
        Dim pFC As IFeatureClass = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(sFolder, 0), IFeatureWorkspace).OpenFeatureClass("r")
        Return CType(pFC, IGeoDataset).SpatialReference
    End Function

    ''' <summary>As MakeClass, in the reference pSR (with its .prj): the vertices, given in UTM zone 33N, are projected into it.</summary>
    Friend Function MakeClassIn(ByVal pSR As ISpatialReference, ByVal sPath As String, ByVal eType As esriGeometryType, ByVal sFields As String, ByVal bZ As Boolean, ParamArray ByVal rows As Object()()) As IFeatureClass
        Dim l As List(Of IFeature) = Feats(MakeClass(Path.Combine(NewFolder("utm"), "u.shp"), eType, sFields, bZ, rows))
        Return FeatureClassBuilder2.WriteShapes(sPath, eType, pSR, sFields, l.Select(Function(f)
                                                                                        Dim g As IGeometry = f.ShapeCopy
                                                                                        g.SpatialReference = Utm33N
                                                                                        g.Project(pSR)
                                                                                        Return New Object() {g}.Concat(sFields.Split(","c).Select(Function(d) Val(f, d.Split(":"c)(0)))).ToArray()
                                                                                    End Function).ToList(), bZ)
    End Function

    ''' <summary>The corners of the rectangle x1..x2, y1..y2.</summary>
    Friend Function Rect(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double()
        Return {x1, y1, x1, y2, x2, y2, x2, y1}
    End Function

    ''' <summary>One row for MakeClass: the vertex list, then the field values.</summary>
    Friend Function Row(ByVal coords As Double(), ParamArray ByVal values As Object()) As Object()
        Return New Object() {coords}.Concat(values).ToArray()
    End Function

    ''' <summary>The features of a class that must exist.</summary>
    Friend Function Feats(ByVal pFC As IFeatureClass) As List(Of IFeature)
        Assert.NotNull(pFC)
        Return FeatureClassBuilder2.Features(pFC).ToList()
    End Function

    ''' <summary>The value of a field that must exist.</summary>
    Friend Function Val(ByVal f As IFeature, ByVal sField As String) As Object
        Dim i As Integer = f.Fields.FindField(sField)
        Assert.True(i >= 0, "no field " & sField)
        Return f.Value(i)
    End Function

    ''' <summary>The vertices of each feature as "x y" text (" z" too with bZ), to the millimetre.</summary>
    Friend Function Where(ByVal pFC As IFeatureClass, Optional ByVal bZ As Boolean = False) As List(Of String)
        Return Feats(pFC).Select(Function(f) String.Join(", ", FeatureClassBuilder2.Vertices(f.Shape).Select(Function(q) Math.Round(q.X, 3) & " " & Math.Round(q.Y, 3) & If(bZ, " " & Math.Round(q.Z, 3), "")))).ToList()
    End Function

    ''' <summary>A map as the host hands it over, showing the classes given under their names.</summary>
    Friend Sub ShowInMap(ParamArray ByVal classes As IFeatureClass())
        Dim app As New ESRI.ArcGIS.Framework.AppRef
        AppContext.MxApplication = app
        For Each pFC In classes
            CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(New ESRI.ArcGIS.Carto.FeatureLayer With {.Name = pFC.AliasName, .FeatureClass = pFC})
        Next
    End Sub

    ''' <summary>The output a browse dialog would fill, set in the wizard's field of that name.</summary>
    Friend Sub SetOutput(ByVal wiz As Form, ByVal sField As String, ByVal sPath As String)
        Dim info As New AppContext.DatasetNameInfo
        AppContext.SetDatasetName(sPath, info)
        wiz.GetType().GetField(sField, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(wiz, info)
    End Sub

    ''' <summary>Calls act with every modal form as soon as it shows (a timer on the dialog's message loop); closes one still open after.</summary>
    Friend Sub WhileModal(ByVal act As Action(Of Form), ByVal run As Action)
        Dim answer As New Timer With {.Interval = 100}
        Dim seen As New HashSet(Of Form)
        AddHandler answer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                        If seen.Add(f) Then act(f) Else f.Close()
                                    Next
                                End Sub
        answer.Start()
        Try
            run()
        Finally
            answer.Stop()
        End Try
    End Sub

End Module
