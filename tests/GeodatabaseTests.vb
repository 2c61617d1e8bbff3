Imports System.IO
Imports App
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' Shapefile feature classes read and written as the jobs use them: the envelope job (the builder
''' behind CYVOVOCore.FeaturesToEnvelopes) reads a shapefile written outside the program and writes
''' its output shapefile row by row.
''' </summary>
Public Class GeodatabaseTests

    Private ReadOnly m_Folder As String = Path.Combine(Path.GetTempPath(), "gdbt_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Folder)
    End Sub

    ''' <summary>Writes two polygons with a NAME attribute as a plain shapefile and opens it through the workspace factory.</summary>
    Private Function InputPolygons() As IFeatureClass
        Dim options As New Shapefiles.Writers.ShapefileWriterOptions(ShapeType.Polygon, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfCharacterField("NAME", 10)})
        Dim wkt As New NetTopologySuite.IO.WKTReader()
        Using writer = Shapefile.OpenWrite(Path.Combine(m_Folder, "parcels.shp"), options)
            writer.Geometry = wkt.Read("POLYGON((0 0, 4 6, 8 0, 0 0))")
            writer.Fields(0).Value = "tri"
            writer.Write()
            writer.Geometry = wkt.Read("POLYGON((10 10, 10 12, 13 12, 13 10, 10 10))")
            writer.Fields(0).Value = "box"
            writer.Write()
        End Using
        Dim ws = CType(New ShapefileWorkspaceFactory().OpenFromFile(m_Folder, 0), IFeatureWorkspace)
        Return ws.OpenFeatureClass("parcels")
    End Function

    <Fact>
    Public Sub FeaturesToEnvelopesWritesOneExpandedEnvelopeWithItsAttributesPerFeature()
        Dim pInFC = InputPolygons()
        Dim sOut = Path.Combine(m_Folder, "env.shp")

        Dim pOutFC = FeatureClassBuilder2.CreateFeatureClass(pInFC, sOut, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(55572), ResourceLoader.GetMessage(55550), 1.0)

        Assert.NotNull(pOutFC)
        Dim rows = Shapefile.ReadAllFeatures(sOut)
        Assert.Equal(2, rows.Length)
        Dim boxes = rows.Select(Function(r) r.Geometry.EnvelopeInternal).ToArray()
        Assert.Equal({-1.0, -1.0, 9.0, 7.0}, {boxes(0).MinX, boxes(0).MinY, boxes(0).MaxX, boxes(0).MaxY})
        Assert.Equal({9.0, 9.0, 14.0, 13.0}, {boxes(1).MinX, boxes(1).MinY, boxes(1).MaxX, boxes(1).MaxY})
        Assert.Equal(Enumerable.Repeat(1.0, 2), rows.Select(Function(r) r.Geometry.Area / r.Geometry.Envelope.Area))
        Assert.Equal({"tri", "box"}, rows.Select(Function(r) CStr(r.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub EnvelopeJobReadsOnlyTheRowsLeftAfterAnEarlierRunDeletedOne()
        Dim pInFC = InputPolygons()
        ' A row deleted and stored through an update cursor is gone from the file the job reads.
        Dim pCursor = pInFC.Update(New QueryFilter With {.WhereClause = "NAME = 'tri'"}, False)
        Dim pFeature = pCursor.NextFeature
        Do While pFeature IsNot Nothing
            pCursor.DeleteFeature()
            pFeature = pCursor.NextFeature
        Loop
        Assert.Single(Shapefile.ReadAllFeatures(Path.Combine(m_Folder, "parcels.shp")))
        Dim sOut = Path.Combine(m_Folder, "env2.shp")

        FeatureClassBuilder2.CreateFeatureClass(pInFC, sOut, ResourceLoader.GetMessage(54199), ResourceLoader.GetMessage(55572), ResourceLoader.GetMessage(55550), 0.0)

        Dim row = Assert.Single(Shapefile.ReadAllFeatures(sOut))
        Assert.Equal("box", CStr(row.Attributes("NAME")))
        Assert.Equal(6.0, row.Geometry.Area, 6)
    End Sub

End Class
