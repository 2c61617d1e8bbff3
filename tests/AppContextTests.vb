Imports System.IO
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' The map as the wizards see it through AppContext and LayerLookup (layer combos, finding a layer,
''' clearing an output to replace), and the tools' names as the factory hands them out.
''' </summary>
Public Class AppContextTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "actx_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Map As IMap

    ''' <summary>An application with an empty map, as the host hands it to the commands.</summary>
    Public Sub New()
        Directory.CreateDirectory(m_Folder)
        Dim app As New AppRef
        AppContext.MxApplication = app
        m_Map = CType(app.Document, IMxDocument).FocusMap
    End Sub

    ''' <summary>Writes a one-feature shapefile and opens it as a feature class.</summary>
    Private Function NewClass(ByVal sName As String, ByVal type As ShapeType, ByVal sWkt As String) As IFeatureClass
        Dim options As New Shapefiles.Writers.ShapefileWriterOptions(type, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfCharacterField("NAME", 10)})
        Using writer = Shapefile.OpenWrite(Path.Combine(m_Folder, sName & ".shp"), options)
            writer.Geometry = New NetTopologySuite.IO.WKTReader().Read(sWkt)
            writer.Fields(0).Value = sName
            writer.Write()
        End Using
        Return CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace).OpenFeatureClass(sName)
    End Function

    ''' <summary>Shows a new one-feature class in the map under its name.</summary>
    Private Function ShowClass(ByVal sName As String, ByVal type As ShapeType, ByVal sWkt As String) As IFeatureClass
        Dim pFC As IFeatureClass = NewClass(sName, type, sWkt)
        m_Map.AddLayer(New FeatureLayer With {.Name = sName, .FeatureClass = pFC})
        Return pFC
    End Function

    <Fact>
    Public Sub AWizardsLayerComboListsOnlyTheMapsLayersOfTheGeometryItAccepts()
        ShowClass("roads", ShapeType.PolyLine, "LINESTRING(0 0, 10 10)")
        ShowClass("parcels", ShapeType.Polygon, "POLYGON((0 0, 0 10, 10 10, 10 0, 0 0))")
        ShowClass("rivers", ShapeType.PolyLine, "LINESTRING(0 5, 10 5)")
        ShowClass("wells", ShapeType.Point, "POINT(3 3)")

        Using wiz As New JalneVik.BufferPolylinesWizard
            Assert.Equal({"rivers", "roads"}, wiz.cmbLay.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub GrabLayerFindsTheFeatureLayerOfThatNameAndNoOther()
        ShowClass("roads", ShapeType.PolyLine, "LINESTRING(0 0, 10 10)")
        Dim pParcels As IFeatureClass = ShowClass("parcels", ShapeType.Polygon, "POLYGON((0 0, 0 10, 10 10, 10 0, 0 0))")

        Assert.Same(pParcels, LayerLookup.GrabLayer("parcels").FeatureClass)
        Assert.Null(LayerLookup.GrabLayer("lakes"))
        ' A layer that lost its data is not offered.
        m_Map.AddLayer(New FeatureLayer With {.Name = "lost"})
        Assert.Null(LayerLookup.GrabLayer("lost"))
    End Sub

    <Fact>
    Public Sub AnOutputToReplaceIsDeletedUnlessALayerOfTheMapShowsIt()
        ShowClass("roads", ShapeType.PolyLine, "LINESTRING(0 0, 10 10)")
        NewClass("old", ShapeType.PolyLine, "LINESTRING(0 5, 10 5)")

        Assert.False(AppContext.DeleteExistingClass(m_Folder, "roads", ""))
        Assert.True(File.Exists(Path.Combine(m_Folder, "roads.shp")))
        Assert.True(AppContext.DeleteExistingClass(m_Folder, "old", ""))
        Assert.False(File.Exists(Path.Combine(m_Folder, "old.shp")))
        Assert.True(AppContext.DeleteExistingClass(m_Folder, "never", ""))
    End Sub

    <Fact>
    Public Sub EachToolsFullNameLeadsTheFactoryBackToThatTool()
        Dim factory As IGPFunctionFactory = New JalneVik.LORBEVANFactory
        Dim listed As IArray = CType(factory.GetFunctionNames(), IArray)
        Dim tools As Integer = 0
        For i As Integer = 0 To listed.Count - 1
            Dim gpName As IGPName = CType(listed.Element(i), IGPName)
            Dim tool As IGPFunction = factory.GetFunction(gpName.Name)
            ' Two listed names have no tool to create.
            If tool Is Nothing Then Continue For
            tools += 1
            Assert.Equal(gpName.Name, CType(tool.FullName, IGPName).Name)
            Assert.IsType(tool.GetType(), tool.FullName.Open())
        Next
        Assert.Equal(136, tools)
    End Sub

End Class
