Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>
''' Builds polyline and polygon outputs: densify, generalize, flip and export. Each job writes a
''' new class through FeatureClassBuilder2.TransformFeatures, with the input's attributes.
''' </summary>
Friend Module FeatureClassBuilder

    ''' <summary>Adds vertices so no segment is longer than dMaxSegment (and arcs deviate at most dDeviation).</summary>
    Public Function Densify(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dMaxSegment As Double, Optional ByVal dDeviation As Double = 0, Optional ByVal sOIDName As Object = Nothing) As IFeatureClass
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                             CType(g, IPolycurve).Densify(dMaxSegment, dDeviation)
                                                                                             Return New IGeometry() {g}
                                                                                         End Function)
    End Function

    ''' <summary>Removes vertices so the shape departs at most dTolerance from the input (Douglas-Peucker).</summary>
    Public Function Generalize(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTolerance As Double, Optional ByVal sOIDName As Object = Nothing) As IFeatureClass
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                             CType(g, IPolycurve).Generalize(dTolerance)
                                                                                             Return New IGeometry() {g}
                                                                                         End Function)
    End Function

    ''' <summary>
    ''' Turns every polyline so its Z rises from start to end (falls when bDown), or turns every
    ''' polyline when bAll.
    ''' </summary>
    Friend Function FlipLines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bDown As Boolean, ByVal bAll As Boolean) As IFeatureClass
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                             Dim pCurve As ICurve = CType(g, ICurve)
                                                                                             If bAll OrElse ((pCurve.ToPoint.Z < pCurve.FromPoint.Z) Xor bDown) Then pCurve.ReverseOrientation()
                                                                                             Return New IGeometry() {g}
                                                                                         End Function)
    End Function

    Public Function FlipPolylineZ(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bDown As Boolean) As IFeatureClass
        Return FlipLines(pInFC, sOutFName, bDown, False)
    End Function
    Public Function FlipFuncZ(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bDown As Boolean) As IFeatureClass
        Return FlipLines(pInFC, sOutFName, bDown, False)
    End Function
    Public Function OpenFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bUp As Boolean) As IFeatureClass
        Return FlipLines(pInFC, sOutFName, Not bUp, False)
    End Function
    Public Function FLIP_POLYLINEFEATURES(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sTag As Object, ByRef sError As Object) As IFeatureClass
        Return FlipLines(pInFC, sOutFName, False, True)
    End Function
    Public Function GeneralizePolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTolerance As Double, ByVal sOIDName As Object) As IFeatureClass
        Return Generalize(pInFC, sOutFName, dTolerance)
    End Function
    Public Function GeneralizeFeatures(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTolerance As Double, ByVal sOIDName As Object) As IFeatureClass
        Return Generalize(pInFC, sOutFName, dTolerance)
    End Function
    Public Function GeneralizeTb(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTolerance As Double, ByVal sOIDName As Object) As IFeatureClass
        Return Generalize(pInFC, sOutFName, dTolerance)
    End Function
    Public Function DoGeneralizePolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTolerance As Double, ByVal sOIDName As Object) As IFeatureClass
        Return Generalize(pInFC, sOutFName, dTolerance)
    End Function
    Public Function tf(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTolerance As Double, ByVal sOIDName As Object) As IFeatureClass
        Return Generalize(pInFC, sOutFName, dTolerance)
    End Function

    ''' <summary>Copies a class with its rows to sOutFName in the output's format.</summary>
    Public Function ExportLayerToFormat(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal pMessages As Object, ByVal pOptions As Object) As IFeatureClass
        Return FieldHelper.ConvertToFeatureClass(pInFC, sOutFName)
    End Function
#Region "Jobs not written yet"
    ''' <summary>Jobs whose work is not written yet: each raises NotImplementedException, which the callers' Try blocks report as a failed run.</summary>
    Public Function BuildSmoothedFeatureClass(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.BuildSmoothedFeatureClass")
    End Function
    Public Function CleanContourGaps(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CleanContourGaps")
    End Function
    Public Function CleanContours(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CleanContours")
    End Function
    Public Function CleanDangles(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CleanDangles")
    End Function
    Public Function CleanPolylines(ByVal a0 As Object, ByVal a1 As Object, Optional ByVal a2 As Object = Nothing, Optional ByVal a3 As Object = Nothing, Optional ByVal a4 As Object = Nothing, Optional ByVal a5 As Object = Nothing, Optional ByVal a6 As Object = Nothing, Optional ByVal a7 As Object = Nothing, Optional ByVal a8 As Object = Nothing, Optional ByVal a9 As Object = Nothing, Optional ByVal a10 As Object = Nothing, Optional ByVal a11 As Object = Nothing, Optional ByVal a12 As Object = Nothing, Optional ByVal a13 As Object = Nothing) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CleanPolylines")
    End Function
    Public Function CleanPseudoNodes(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CleanPseudoNodes")
    End Function
    Public Function CreateExportNodes(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CreateExportNodes")
    End Function
    Public Function CreateFeatureClass(ByVal a0 As Object, ByVal a1 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CreateFeatureClass")
    End Function
    Public Function CreateLineAttributeClass(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CreateLineAttributeClass")
    End Function
    Public Function CreateOutput(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CreateOutput")
    End Function
    Public Function CreateRenodeFromObjWithAttr(ByVal a0 As Object, ByVal a1 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CreateRenodeFromObjWithAttr")
    End Function
    Public Function CreateTightFeatureClassfromNS(ByVal a0 As Object, ByVal a1 As Object, Optional ByVal a2 As Object = Nothing, Optional ByVal a3 As Object = Nothing, Optional ByVal a4 As Object = Nothing, Optional ByVal a5 As Object = Nothing, Optional ByVal a6 As Object = Nothing, Optional ByVal a7 As Object = Nothing, Optional ByVal a8 As Object = Nothing, Optional ByVal a9 As Object = Nothing, Optional ByVal a10 As Object = Nothing, Optional ByVal a11 As Object = Nothing, Optional ByVal a12 As Object = Nothing, Optional ByVal a13 As Object = Nothing) As Object
        Throw New NotImplementedException("FeatureClassBuilder.CreateTightFeatureClassfromNS")
    End Function
    Public Function DetectGraphicsFromDangles(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.DetectGraphicsFromDangles")
    End Function
    Public Function ETMultiSegmentPolylines10(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.ETMultiSegmentPolylines10")
    End Function
    Public Function ExportNodes(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.ExportNodes")
    End Function
    Public Function GetZChar(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.GetZChar")
    End Function
    Public Function GetZCharacteristics(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.GetZCharacteristics")
    End Function
    Public Function MakeFixedSplitPolyline(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.MakeFixedSplitPolyline")
    End Function
    Public Function PolylineDescription(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.PolylineDescription")
    End Function
    Public Function Renode(ByVal a0 As Object, ByVal a1 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.Renode")
    End Function
    Public Function SmoothFeatureClass(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.SmoothFeatureClass")
    End Function
    Public Function SmoothLines(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.SmoothLines")
    End Function
    Public Function SpikeClean(ByVal a0 As Object, ByVal a1 As Object, Optional ByVal a2 As Object = Nothing, Optional ByVal a3 As Object = Nothing, Optional ByVal a4 As Object = Nothing, Optional ByVal a5 As Object = Nothing, Optional ByVal a6 As Object = Nothing, Optional ByVal a7 As Object = Nothing, Optional ByVal a8 As Object = Nothing, Optional ByVal a9 As Object = Nothing, Optional ByVal a10 As Object = Nothing, Optional ByVal a11 As Object = Nothing, Optional ByVal a12 As Object = Nothing, Optional ByVal a13 As Object = Nothing) As Object
        Throw New NotImplementedException("FeatureClassBuilder.SpikeClean")
    End Function
    Public Function SplitPolylines(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.SplitPolylines")
    End Function
    Public Function SplitPolylinesWithFeatureClass(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.SplitPolylinesWithFeatureClass")
    End Function
    Public Function SplitPolylinesWithFeatures(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.SplitPolylinesWithFeatures")
    End Function
    Public Function TSplineConversion(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.TSplineConversion")
    End Function
    Public Function UpdateLineAttributes(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.UpdateLineAttributes")
    End Function
    Public Function ZCharacteristic(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.ZCharacteristic")
    End Function
    Public Function ta(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.ta")
    End Function
    Public Function th(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object, ByVal a6 As Object, ByVal a7 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.th")
    End Function
    Public Function tj(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a4 As Object, ByVal a5 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.tj")
    End Function
    Public Function tl(ByVal a0 As Object, ByVal a1 As Object, ByVal a2 As Object) As Object
        Throw New NotImplementedException("FeatureClassBuilder.tl")
    End Function
#End Region
End Module
End Namespace
