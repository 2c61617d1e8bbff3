Imports System.IO
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports NetTopologySuite.IO.Esri
Imports Xunit

''' <summary>
''' The wizard forms AdvancedMergeWizard to PointAngleAndPositionWizard as they fill their pages from the map.
''' </summary>
Public Class WizardsAPTests

    <Fact>
    Public Sub PerpendicularsWizardOffersThePolygonLayersFirstAndTheLineLayersSecond()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wzap_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim app As New AppRef
        AppContext.MxApplication = app
        Dim pMap As IMap = CType(app.Document, IMxDocument).FocusMap
        For Each item In {("parcels", ShapeType.Polygon, "POLYGON((0 0, 0 10, 10 10, 10 0, 0 0))"), ("roads", ShapeType.PolyLine, "LINESTRING(0 0, 10 10)"),
                          ("lakes", ShapeType.Polygon, "POLYGON((20 0, 20 5, 25 5, 20 0))"), ("wells", ShapeType.Point, "POINT(3 3)")}
            Using writer = Shapefile.OpenWrite(Path.Combine(folder, item.Item1 & ".shp"), New Shapefiles.Writers.ShapefileWriterOptions(item.Item2, New Dbf.Fields.DbfField() {New Dbf.Fields.DbfCharacterField("NAME", 10)}))
                writer.Geometry = New NetTopologySuite.IO.WKTReader().Read(item.Item3)
                writer.Fields(0).Value = item.Item1
                writer.Write()
            End Using
            Dim pFC As IFeatureClass = CType(New ShapefileWorkspaceFactory().OpenFromFile(folder, 0), IFeatureWorkspace).OpenFeatureClass(item.Item1)
            pMap.AddLayer(New FeatureLayer With {.Name = item.Item1, .FeatureClass = pFC})
        Next

        Using wiz As New JalneVik.PerpendicularsWizard
            Assert.Equal({"lakes", "parcels"}, wiz.cmbLay.Items.Cast(Of String)().ToArray())
            Assert.Equal({"roads"}, wiz.cmbLay1.Items.Cast(Of String)().ToArray())
        End Using
    End Sub

End Class
