Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>The Connect Points job behind the wizard, the tool and the API method.</summary>
Friend Module ConnectPointsProcessor

    ''' <summary>
    ''' Connects each point to its iNumPoints nearest neighbours closer than dCutOff, as lines with
    ''' sfid, fromnode, tonode (the points' OIDs) and length. A line between two points is written
    ''' once; with bAddDuplicates each point's own connection is written, so two points that are
    ''' each other's neighbours get a line each way. One neighbour (or two points) is
    ''' PointConnectionTools.ET_ConnectToClosestPoint. Nothing when the lines can't be written.
    ''' </summary>
    Public Function ConnectPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal iNumPoints As Integer, ByVal dCutOff As Double, ByVal bAddDuplicates As Boolean) As IFeatureClass
        If pInFC Is Nothing Then Return Nothing
        If iNumPoints <= 1 OrElse pInFC.FeatureCount(Nothing) <= 2 Then Return PointConnectionTools.ET_ConnectToClosestPoint(pInFC, sOutFName, dCutOff, bAddDuplicates)
        Try
            Dim pts As List(Of IFeature) = GeometryHelper.FeatureList(pInFC)
            Dim dist = Function(a As IFeature, b As IFeature) Math.Sqrt((CType(a.Shape, IPoint).X - CType(b.Shape, IPoint).X) ^ 2 + (CType(a.Shape, IPoint).Y - CType(b.Shape, IPoint).Y) ^ 2)
            Dim written As New HashSet(Of String)
            Dim rows As New List(Of Object())
            For Each a As IFeature In pts
                For Each b As IFeature In pts.Where(Function(x) x.OID <> a.OID AndAlso dist(a, x) < dCutOff).OrderBy(Function(x) dist(a, x)).Take(iNumPoints)
                    If Not bAddDuplicates AndAlso Not written.Add(Math.Min(a.OID, b.OID) & "-" & Math.Max(a.OID, b.OID)) Then Continue For
                    Dim pLine As IPolyline = FeatureClassBuilder2.PolylineFrom({CType(a.ShapeCopy, IPoint), CType(b.ShapeCopy, IPoint)})
                    rows.Add(New Object() {pLine, rows.Count, a.OID, b.OID, pLine.Length})
                Next
            Next
            Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, CType(pInFC, IGeoDataset).SpatialReference, "sfid:I,fromnode:I,tonode:I,length:D", rows)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
End Namespace
