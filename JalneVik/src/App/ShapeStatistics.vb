Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>Area and circularity statistics of a polygon layer, and selections by them.</summary>
Friend Module ShapeStatistics

    ''' <summary>"min TAB max TAB mean" of f over the layer's features.</summary>
    Private Function Stats(ByVal vLayer As Object, ByVal pMap As Object, ByVal f As Func(Of IGeometry, Double)) As String
        Dim v As List(Of Double) = GeometryHelper.FeatureList(GeometryHelper.AsClass(vLayer, pMap)).Select(Function(x) f(x.Shape)).ToList()
        ' An empty layer reports three zeros, because Min and Max would throw on an empty list.
        If v.Count = 0 Then Return "0" & vbTab & "0" & vbTab & "0"
        ' Fields are min, max and mean; for areas 2, 4 and 9 this gives "2 TAB 9 TAB 5".
        Return v.Min & vbTab & v.Max & vbTab & v.Average
    End Function
    ''' <summary>Selects on the layer the features for which f is below dMax; returns their count.</summary>
    Private Function SelectBelow(ByVal pLayer As IFeatureLayer, ByVal dMax As Double, ByVal f As Func(Of IGeometry, Double)) As String
        Dim pFC As IFeatureClass = GeometryHelper.AsClass(pLayer)
        ' The test is strictly below, so a feature whose value equals dMax is left out.
        Dim ids As List(Of Integer) = GeometryHelper.FeatureList(pFC).Where(Function(x) f(x.Shape) < dMax).Select(Function(x) x.OID).ToList()
        ' If the layer cannot hold a selection, the matches are still counted but nothing is
        ' selected.
        If TypeOf pLayer Is IFeatureSelection Then
            Dim pSelection As IFeatureSelection = CType(pLayer, IFeatureSelection)
            ' Clearing first leaves only the new matches selected, not earlier ones.
            pSelection.Clear()
            For Each id As Integer In ids
                pSelection.SelectionSet.Add(id)
            Next
        End If
        Return CStr(ids.Count)
    End Function
    Private Function Area(ByVal g As IGeometry) As Double
        ' Abs keeps the value non-negative whatever sign IArea reports.
        Return Math.Abs(CType(g, IArea).Area)
    End Function

    Public Function SelectLongest(ByVal vLayer As Object, ByVal pMap As Object) As String
        ' Only reports area statistics and selects nothing.
        Return Stats(vLayer, pMap, AddressOf Area)
    End Function
    Public Function SelectByMinCircularity(ByVal vLayer As Object, ByVal pMap As Object) As String
        Return Stats(vLayer, pMap, AddressOf PolygonGeneralizer.Circularity)
    End Function
    Public Function SelectByMaxTouch(ByVal pLayer As IFeatureLayer, ByVal dMax As Double) As String
        ' Selects the polygons whose area is below dMax.
        Return SelectBelow(pLayer, dMax, AddressOf Area)
    End Function
    Public Function SelectByCircularity(ByVal pLayer As IFeatureLayer, ByVal dMax As Double) As String
        ' Selects the polygons whose Circularity value is below dMax.
        Return SelectBelow(pLayer, dMax, AddressOf PolygonGeneralizer.Circularity)
    End Function
End Module
End Namespace
