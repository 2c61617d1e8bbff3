Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Allocation of customers to facilities.</summary>
Friend Module FacilityAllocator

    ''' <summary>
    ''' Chooses iCount facilities (all when iCount is 0 or less or not smaller than their number)
    ''' one by one, each time the one that most lowers the customers' total distance to their
    ''' nearest chosen facility; links every customer within dCutOff (any distance when 0 or less)
    ''' to its nearest chosen facility. Distances are measured in the facilities' reference. Writes
    ''' the links (customer attributes, FAC_FID, DISTANCE) to sLinkFName, in the facilities'
    ''' reference, and returns them; with sFacFName also the chosen facilities with their
    ''' customer count (CUSTOMERS).
    ''' </summary>
    Public Function Allocate(ByVal pFacFC As IFeatureClass, ByVal pCustFC As IFeatureClass, ByVal sLinkFName As String, ByVal sFacFName As String, ByVal vCount As Object, ByVal v6 As Object, ByVal v7 As Object, ByVal v8 As Object, ByVal dCutOff As Object, Optional ByRef sMsg As String = "") As IFeatureClass
        Try
            Dim facs As List(Of IFeature) = GeometryHelper.FeatureList(pFacFC), custs As List(Of IFeature) = GeometryHelper.FeatureList(pCustFC, pFacFC)
            If facs.Count = 0 OrElse custs.Count = 0 Then Return Nothing
            Dim dist As Double(,) = New Double(facs.Count - 1, custs.Count - 1) {}
            For i As Integer = 0 To facs.Count - 1
                For j As Integer = 0 To custs.Count - 1
                    dist(i, j) = CType(facs(i).Shape, IProximityOperator).ReturnDistance(custs(j).Shape)
                Next
            Next
            Dim n As Integer = CInt(GeometryHelper.Num(vCount, 0))
            If n <= 0 OrElse n > facs.Count Then n = facs.Count
            Dim chosen As New List(Of Integer)
            Dim total = Function(l As List(Of Integer)) Enumerable.Range(0, custs.Count).Sum(Function(j) l.Min(Function(i) dist(i, j)))
            Do While chosen.Count < n
                Dim best As Integer = Enumerable.Range(0, facs.Count).Where(Function(i) Not chosen.Contains(i)).OrderBy(Function(i) total(chosen.Concat({i}).ToList())).First()
                chosen.Add(best)
            Loop
            Dim dCut As Double = GeometryHelper.Num(dCutOff, 0)
            Dim links As New List(Of Object()), counts As New Dictionary(Of Integer, Integer)
            For j As Integer = 0 To custs.Count - 1
                Dim jj As Integer = j
                Dim i As Integer = chosen.OrderBy(Function(k) dist(k, jj)).First()
                If dCut > 0 AndAlso dist(i, j) > dCut Then Continue For
                counts(i) = If(counts.ContainsKey(i), counts(i), 0) + 1
                links.Add(New Object() {FeatureClassBuilder2.PolylineFrom({FeatureClassBuilder2.Vertices(facs(i).Shape)(0), FeatureClassBuilder2.Vertices(custs(j).Shape)(0)}), custs(j), facs(i).OID, dist(i, j)})
            Next
            If Not String.IsNullOrEmpty(sFacFName) Then GeometryHelper.EmitWith(pFacFC, sFacFName, pFacFC.ShapeType, "CUSTOMERS:I", chosen.Select(Function(i) New Object() {facs(i).ShapeCopy, facs(i), If(counts.ContainsKey(i), counts(i), 0)}))
            Return GeometryHelper.EmitWith(pCustFC, sLinkFName, esriGeometryType.esriGeometryPolyline, "FAC_FID:I,DISTANCE:D", links, CType(pFacFC, IGeoDataset).SpatialReference)
        Catch ex As Exception
            sMsg = ex.Message
            Return Nothing
        End Try
    End Function
End Module
End Namespace
