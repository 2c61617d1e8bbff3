Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI

Imports ESRI.ArcGIS.AnalysisTools

Imports JalneVik

Namespace App
Partial Module PointConnectionTools

    ''' <summary>
    ''' Atan(1) is π/4, so this holds π.
    ''' </summary>
    Private dPI As Double = 4.0 * Math.Atan(1.0)
    ''' <summary>
    ''' The trailing backslash lets a file name be appended directly.
    ''' </summary>
    Private applicationPath As String = AppServices.ApplicationInstance.Info.DirectoryPath + "\"

    ''' <summary>
    ''' Chains points into polylines with the fromnode and tonode OIDs. Returns Nothing after a
    ''' message when there are fewer than two points, after a failed triangulation, or on any
    ''' exception.
    ''' </summary>
    Public Function ETC_ConnectLinearPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dMaxGap As Double, Optional ByVal bAvoidLoops As Boolean = True) As IFeatureClass

        'This Tool connects points in a feature class to create a linear series
        'of points.  It uses an approach similar to that used in the Connect Road Points Tool; however,
        'it is much more simplistic since there is no need to ensure that the data structure is a tree
        Dim intialCondition As Boolean
        Dim aSrcCur As IFeatureCursor = Nothing
        Dim aSrcFeat As IFeature
        Dim aNextFeat As IFeature
        Dim srcFeatureBuf As IFeatureBuffer = Nothing
        Dim aCur As IFeatureCursor = Nothing
        Dim srcFCType As IFeatureClass
        Dim pCFc As IFeatureClass
        Try
            Dim outFileType As String = "shp"
            Dim sOutFPath As String = FieldHelper.ParseToPath(sOutFName)
            Dim aGDSData As IGeoDataset = CType(pInFC, IGeoDataset)
            Dim aEnv As IEnvelope = aGDSData.Extent
            Dim Lenth As Double = aEnv.Width + aEnv.Height
            Dim sr As ISpatialReference = aGDSData.SpatialReference
            Dim dLinearUnit As Double = NativeMethods.FindLinearUnit(pInFC)
            Dim w, h As Double
            w = aEnv.Width
            h = aEnv.Height
            Dim MaxL As Double
            If h > w Then
                MaxL = h
            Else
                MaxL = w
            End If
            Dim iFC As Integer = pInFC.FeatureCount(Nothing)
            ' At least two points are needed to form a line.
            If iFC <= 1 Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(64456), ResourceLoader.GetString(64539), False)
                ETC_ConnectLinearPoints = Nothing
                Exit Function
            End If

            ' Two points give exactly one edge, so the triangulation is skipped and the line is
            ' written directly.
            If iFC = 2 Then
                aSrcCur = pInFC.Search(Nothing, False)

                aSrcFeat = aSrcCur.NextFeature
                Dim pt0 As IPoint = aSrcFeat.ShapeCopy
                aNextFeat = aSrcCur.NextFeature
                Dim pt1 As IPoint = aNextFeat.ShapeCopy
                Dim pLine As IPolyline = New PolylineClass()
                pLine.FromPoint = pt0
                pLine.ToPoint = pt1
                srcFCType = FieldHelper.CreateFeatureClass(sOutFName, "shp", "POLYLINE", sr, "EDGES", False, False)
                If srcFCType Is Nothing Then
                    ETC_ConnectLinearPoints = Nothing
                    Exit Function
                End If
                FieldHelper.AddField(srcFCType, "sfid", ResourceLoader.GetString(64591), 7, 0, "", 0)
                Dim SFidx As Integer = srcFCType.FindField("sfid")
                ' By the end of this block TFidx indexes fromnode, lenidx indexes tonode and
                ' idxfield indexes length. The buffer assignments below rely on that pairing.
                Dim TFidx As Integer = -1
                Dim lenidx As Integer = -1
                Dim idxfield As Integer = -1
                FieldHelper.AddField(srcFCType, "fromnode", ResourceLoader.GetString(64617), 7, 0, "", 0)
                TFidx = srcFCType.FindField("fromnode")
                FieldHelper.AddField(srcFCType, "tonode", ResourceLoader.GetString(64617), 7, 0, "", 0)
                lenidx = srcFCType.FindField("tonode")
                FieldHelper.AddField(srcFCType, "length", ResourceLoader.GetString(7861), 10, 5, "", 0)
                idxfield = srcFCType.FindField("length")
                ' As on the triangulation path, points farther apart than the gap give a class
                ' with no line.
                If pLine.Length > dMaxGap Then
                    ETC_ConnectLinearPoints = srcFCType
                    Exit Function
                End If
                ' This is a buffered insert cursor. The Release in Finally ends it after the
                ' single InsertFeature.
                aCur = srcFCType.Insert(True)
                srcFeatureBuf = srcFCType.CreateFeatureBuffer
                ' sfid 0 marks the only edge in this class.
                srcFeatureBuf.Value(SFidx) = 0
                srcFeatureBuf.Value(idxfield) = pLine.Length
                srcFeatureBuf.Value(TFidx) = aSrcFeat.OID
                srcFeatureBuf.Value(lenidx) = aNextFeat.OID
                srcFeatureBuf.Shape = pLine
                Dim newFeatureId As Object = aCur.InsertFeature(srcFeatureBuf)
                ETC_ConnectLinearPoints = srcFCType
                Exit Function
            End If

            ' The gap is capped at the longer side of the input extent. With an extent of 500 x
            ' 200 and dMaxGap 600, 500 is used.
            If dMaxGap > MaxL Then dMaxGap = MaxL
            Dim hEdges As New List(Of clsHEdge)
            Dim pTin As New JalneVik.Tin
            ' Any return but -1 means the triangulation failed. The function returns Nothing
            ' without showing a message.
            Dim iret As Integer = pTin.TriangulateFeatureClass(pInFC, dLinearUnit, "")
            If iret <> -1 Then
                ETC_ConnectLinearPoints = Nothing
                Exit Function
            End If

            hEdges = pTin.SelectCollapsibleEdges(dMaxGap, bAvoidLoops)

            If Not hEdges Is Nothing Then

                ' The extra flat-triangle removal and short-edge selection run only when loops are
                ' to be avoided.
                If bAvoidLoops = True Then
                    intialCondition = pTin.RemoveFlatTriangles(hEdges)
                    intialCondition = pTin.SelectShortEdges(hEdges, dMaxGap)

                End If

                ' The edges go to a uniquely named class first, because sOutFName is kept free for
                ' the export below.
                Dim tmpFName As String = FieldHelper.UniqueFileName(sOutFPath, sOutFName)
                pCFc = ConnectRoadPtsFeatClass(pTin, hEdges, tmpFName, sr, False, False)
            Else
                pCFc = Nothing
            End If


            If pCFc Is Nothing Then

                ETC_ConnectLinearPoints = Nothing

                Exit Function
            End If
            ' The TIN is released before the export. The forced collection lets unreferenced
            ' wrappers be reclaimed before the next large step.
            Dim FreeTinMem As Boolean = pTin.ReleaseTopology
            System.GC.Collect()

            Dim cnStrs As New List(Of String)
            ' The result is exported to the requested name. If that returns Nothing, the result is
            ' converted instead. The intermediate class is deleted on either path.
            srcFCType = FeatureClassBuilder.ExportLayerToFormat(pCFc, sOutFName, cnStrs, Nothing)
            If srcFCType Is Nothing Then
                Dim dZst As New Dictionary(Of String, String)
                srcFCType = FieldHelper.ConvertToFeatureClass(pCFc, sOutFName, "EDGES", sr, dZst, False, False)
            End If
            FieldHelper.DeleteFeatureClass(pCFc)

            ETC_ConnectLinearPoints = srcFCType

        Catch ex As Exception
            ' Any exception is reported and turns into Nothing. Finally still releases whichever
            ' cursors and buffer were created.
            DialogHelper.ShowMessage(ex.Message, ResourceLoader.GetString(64650), False)
            ETC_ConnectLinearPoints = Nothing
        Finally
            NativeMethods.Release(aCur)
            NativeMethods.Release(srcFeatureBuf)
            NativeMethods.Release(aSrcCur)
        End Try
    End Function


    ''' <summary>
    ''' Unlike ETC_ConnectLinearPoints, this writes straight to outFileName with no intermediate
    ''' class.
    ''' </summary>
    Public Function ET_ConnectToClosestPoint(ByVal pInFC As IFeatureClass, ByVal outFileName As String, ByVal dCutOff As Double, Optional ByVal bAddDuplicates As Boolean = False) As IFeatureClass
        '
        'Module: mdBathymetry
        'This routine connects Hydro Points to their closest neighbor if the closest
        'neighbor is within dCutOff. If bAddDuplicates is true it adds a second
        'connection to the closest neighbor from that point.
        Dim srcFeatureBuf As IFeatureBuffer = Nothing
        Dim aCur As IFeatureCursor = Nothing
        Dim aSrcCur As IFeatureCursor = Nothing
        Dim srcFCType As IFeatureClass
        Try
            Dim aGDSData As IGeoDataset = CType(pInFC, IGeoDataset)
            Dim aEnv As IEnvelope = aGDSData.Extent
            Dim Lenth As Double = aEnv.Width + aEnv.Height
            Dim sr As ISpatialReference = aGDSData.SpatialReference
            Dim dLinearUnit As Double = NativeMethods.FindLinearUnit(pInFC)

            Dim iFC As Integer = pInFC.FeatureCount(Nothing)
            If iFC <= 1 Then
                DialogHelper.ShowMessage(ResourceLoader.GetString(64456), ResourceLoader.GetString(64539), False)

                ET_ConnectToClosestPoint = Nothing

                Exit Function
            End If
            If iFC = 2 Then
                aSrcCur = pInFC.Search(Nothing, False)
                Dim aSrcFeat As IFeature = aSrcCur.NextFeature
                Dim pt0 As IPoint = aSrcFeat.ShapeCopy
                Dim aNextFeat As IFeature = aSrcCur.NextFeature
                Dim pt1 As IPoint = aNextFeat.ShapeCopy
                Dim pLine As IPolyline = New PolylineClass()
                pLine.FromPoint = pt0
                pLine.ToPoint = pt1
                srcFCType = FieldHelper.CreateFeatureClass(outFileName, "shp", "POLYLINE", sr, "EDGES", False, False)
                If srcFCType Is Nothing Then
                    ET_ConnectToClosestPoint = Nothing
                    Exit Function
                End If

                FieldHelper.AddField(srcFCType, "sfid", ResourceLoader.GetString(64591), 7, 0, "", 0)
                Dim SFidx As Integer = srcFCType.FindField("sfid")
                Dim TFidx As Integer = -1
                Dim lenidx As Integer = -1
                Dim idxfield As Integer = -1
                FieldHelper.AddField(srcFCType, "fromnode", ResourceLoader.GetString(64617), 7, 0, "", 0)
                TFidx = srcFCType.FindField("fromnode")
                FieldHelper.AddField(srcFCType, "tonode", ResourceLoader.GetString(64617), 7, 0, "", 0)
                lenidx = srcFCType.FindField("tonode")
                FieldHelper.AddField(srcFCType, "length", ResourceLoader.GetString(7861), 10, 5, "", 0)
                idxfield = srcFCType.FindField("length")
                ' As on the triangulation path, points no closer than the cut-off give a class
                ' with no line.
                If pLine.Length >= dCutOff Then
                    ET_ConnectToClosestPoint = srcFCType
                    Exit Function
                End If
                aCur = srcFCType.Insert(True)
                srcFeatureBuf = srcFCType.CreateFeatureBuffer
                srcFeatureBuf.Value(SFidx) = 0
                srcFeatureBuf.Value(idxfield) = pLine.Length
                srcFeatureBuf.Value(TFidx) = aSrcFeat.OID
                srcFeatureBuf.Value(lenidx) = aNextFeat.OID
                srcFeatureBuf.Shape = pLine
                aCur.InsertFeature(srcFeatureBuf)  ' one connection 
                ' The duplicate is the same segment reversed, with sfid 1 and the node OIDs
                ' swapped. It has the same length as the first.
                If bAddDuplicates Then
                    ' Reversing keeps the geometry direction in step with the swapped fromnode and
                    ' tonode values.
                    pLine.ReverseOrientation()
                    aCur.Flush()
                    NativeMethods.Release(aCur)
                    NativeMethods.Release(srcFeatureBuf)
                    aCur = srcFCType.Insert(True)
                    srcFeatureBuf = srcFCType.CreateFeatureBuffer
                    srcFeatureBuf.Value(SFidx) = 1
                    srcFeatureBuf.Value(idxfield) = pLine.Length
                    srcFeatureBuf.Value(TFidx) = aNextFeat.OID
                    srcFeatureBuf.Value(lenidx) = aSrcFeat.OID
                    srcFeatureBuf.Shape = pLine
                    Dim dupFeatureId As Object = aCur.InsertFeature(srcFeatureBuf) 'another for the duplicate     
                End If
                ET_ConnectToClosestPoint = srcFCType
                Exit Function
            End If
            Dim hEdges As New List(Of clsHEdge)
            Dim pTin As New JalneVik.Tin
            ' This tool passes "ELEVATION" to the triangulation, while the linear, densify and
            ' road tools pass an empty string.
            Dim iret As Integer = pTin.TriangulateFeatureClass(pInFC, dLinearUnit, "ELEVATION")
            If iret <> -1 Then
                ET_ConnectToClosestPoint = Nothing

                Exit Function
            End If

            ' Returns Nothing from the edge search, so no output class is created and the function
            ' returns Nothing.
            hEdges = pTin.FindShortestEdges(dCutOff, bAddDuplicates)

            If Not hEdges Is Nothing Then

                ' The last two arguments are True here and False in the other callers.
                srcFCType = ConnectRoadPtsFeatClass(pTin, hEdges, outFileName, sr, True, True)
            Else
                srcFCType = Nothing
            End If

            Dim FreeTinMem As Boolean = pTin.ReleaseTopology
            System.GC.Collect()
            ET_ConnectToClosestPoint = srcFCType

        Catch ex As Exception
            DialogHelper.ShowMessage(ex.Message, ResourceLoader.GetString(64997), False)
            ET_ConnectToClosestPoint = Nothing
        Finally
            NativeMethods.Release(aCur)
            NativeMethods.Release(srcFeatureBuf)
            NativeMethods.Release(aSrcCur)
        End Try
    End Function

    ''' <summary>
    ''' This tool does not check the point count before triangulating.
    ''' </summary>
    Public Function ETC_DensifyPoints(ByVal pInFC As IFeatureClass, ByVal outFileName As String, ByVal dMinGap As Double, ByVal dMaxGap As Double, Optional ByVal bTryToFixIntersections As Boolean = False) As IFeatureClass
        'This Function "densifies" the bathymetry data through densifying linear point sets
        'It adds points where dMaxGap is exceeded, but requires dMinGap between points
        'It is unlikely that such data is "correct" as there is no "source" data available to
        'support such addiitons, it is here only for visualizations purposes
        '
        'Module: mdBathymetry
        Dim bStatus As Boolean
        Dim pCFc As IFeatureClass
        Try
            Dim aGDSData As IGeoDataset = CType(pInFC, IGeoDataset)
            Dim aEnv As IEnvelope = aGDSData.Extent
            Dim Lenth As Double = aEnv.Width + aEnv.Height
            Dim sr As ISpatialReference = aGDSData.SpatialReference
            Dim dLinearUnit As Double = NativeMethods.FindLinearUnit(pInFC)
            Dim hEdges As New List(Of clsHEdge)
            Dim pTin As New JalneVik.Tin
            Dim iret As Integer = pTin.TriangulateFeatureClass(pInFC, dLinearUnit, "")
            If iret <> -1 Then
                ETC_DensifyPoints = Nothing
                Exit Function
            End If

            ' The collection, flat-triangle removal and pruning steps are the same as in
            ' ETC_ConnectRoadPoints. Only the writer that produces the output differs.
            hEdges = pTin.CollectEdgesForRemoval(dMaxGap)

            If Not hEdges Is Nothing Then

                bStatus = pTin.RemoveFlatTriangles(hEdges)
                ' Edges are pruned with three times the minimum gap; with dMinGap 2 the threshold
                ' is 6.
                bStatus = pTin.PruneEdgeList(hEdges, 3.0 * dMinGap, bTryToFixIntersections)

                ' dMinGap is also passed to the writer, separately from the pruning threshold
                ' above.
                pCFc = densifyPointsFeatClass(pTin, hEdges, outFileName, sr, dMinGap)
            Else
                pCFc = Nothing
            End If


            Dim FreeTinMem As Boolean = pTin.ReleaseTopology
            System.GC.Collect()

            ETC_DensifyPoints = pCFc

        Catch ex As Exception
            DialogHelper.ShowMessage(ex.Message, ResourceLoader.GetString(65046), False)
            ETC_DensifyPoints = Nothing
        End Try
    End Function

    Public Function ETC_ConnectRoadPoints(ByVal pInFC As IFeatureClass, ByVal outFileName As String, ByVal dMinGap As Double, ByVal dMaxGap As Double, Optional ByVal bTryToFixIntersections As Boolean = False) As IFeatureClass
        'This is a Development Tool
        'Adds new points to a feature of points that are to be connected using this tool. It is intended
        'to add new points to linearly connected gaps.
        '
        'Inputs:  an existing feature class of points
        '             dMinGap is the minimum gap between physical points
        '             dMaxGap is the maximum gap between points that are not connected
        '
        'Outupt:  a New feature class with connected points added.  Points are connected with a user defined
        '         minimun gap of dMinGap and a gap of dMaxGap if no physical points are located in between.
        'Module: mdBathymetry
        Dim bStatus As Boolean
        Dim pCFc As IFeatureClass
        Try
            Dim aGDSData As IGeoDataset = CType(pInFC, IGeoDataset)
            Dim aEnv As IEnvelope = aGDSData.Extent
            Dim Lenth As Double = aEnv.Width + aEnv.Height
            Dim sr As ISpatialReference = aGDSData.SpatialReference
            Dim dLinearUnit As Double = NativeMethods.FindLinearUnit(pInFC)
            Dim hEdges As New List(Of clsHEdge)
            Dim pTin As New JalneVik.Tin
            Dim iret As Integer = pTin.TriangulateFeatureClass(pInFC, dLinearUnit, "")
            If iret <> -1 Then
                ETC_ConnectRoadPoints = Nothing
                Exit Function
            End If

            ' This shares its pipeline with ETC_DensifyPoints. The output here is written by
            ' ConnectRoadPtsFeatClass instead.
            hEdges = pTin.CollectEdgesForRemoval(dMaxGap)

            If Not hEdges Is Nothing Then

                bStatus = pTin.RemoveFlatTriangles(hEdges)
                ' The status returned by each step is overwritten and never checked.
                bStatus = pTin.PruneEdgeList(hEdges, 3.0 * dMinGap, bTryToFixIntersections)

                pCFc = ConnectRoadPtsFeatClass(pTin, hEdges, outFileName, sr, False, False)
            Else
                pCFc = Nothing
            End If


            Dim FreeTinMem As Boolean = pTin.ReleaseTopology
            System.GC.Collect()

            ETC_ConnectRoadPoints = pCFc

        Catch ex As Exception
            DialogHelper.ShowMessage(ex.Message, ResourceLoader.GetString(65081), False)
            ETC_ConnectRoadPoints = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The weight field name is handed to the triangulation, so the TIN carries the weights that
    ''' removeDataPointsByWeight uses.
    ''' </summary>
    Public Function ETC_WeedPointsbyWeight(ByVal pInFC As IFeatureClass, ByVal outFileName As String, ByVal sWeightField As String, ByVal dLenTol As Double, ByVal dMaxGap As Double, ByVal iWeed As Integer, ByVal bAggressive As Boolean) As IFeatureClass
        'This Function Weeds points based on an identified weight field.  Points can be eliminated based
        'on their weight in conjunction with points being less than a defined tolerance separated
        'Module: mdBathymetry
        Dim bStatus As Boolean
        Dim pCFc As IFeatureClass
        Try
            Dim aGDSData As IGeoDataset = CType(pInFC, IGeoDataset)
            Dim aEnv As IEnvelope = aGDSData.Extent
            Dim Lenth As Double = aEnv.Width + aEnv.Height
            Dim sr As ISpatialReference = aGDSData.SpatialReference
            Dim dLinearUnit As Double = NativeMethods.FindLinearUnit(pInFC)

            Dim hEdges As New List(Of clsHEdge)
            Dim pTin As New JalneVik.Tin
            Dim iret As Integer = pTin.TriangulateFeatureClass(pInFC, dLinearUnit, sWeightField)
            If iret <> -1 Then
                ETC_WeedPointsbyWeight = Nothing
                Exit Function
            End If

            ' outFileName is passed both to the weeding step and to formConnectFC. The weeding
            ' status does not stop the output from being formed.
            bStatus = pTin.removeDataPointsByWeight(outFileName, dLenTol, dMaxGap, iWeed, bAggressive)

            pCFc = formConnectFC(pTin, outFileName, sr)

            ' No cursors are opened here, so there is no Finally block.
            Dim FreeTinMem As Boolean = pTin.ReleaseTopology
            System.GC.Collect()

            ETC_WeedPointsbyWeight = pCFc

        Catch ex As Exception
            DialogHelper.ShowMessage(ex.Message, ResourceLoader.GetString(65124), False)
            ETC_WeedPointsbyWeight = Nothing
        End Try
    End Function


    Public Function FindClosestPoint(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double) As IFeatureClass
        Return ET_ConnectToClosestPoint(pInFC, sOutFName, dCutOff)
    End Function
    Public Function FindClosestPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double) As IFeatureClass
        Return ET_ConnectToClosestPoint(pInFC, sOutFName, dCutOff)
    End Function
    Public Function ET_ConnectPointsToClosestLine(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dCutOff As Double) As IFeatureClass
        Return ET_ConnectToClosestPoint(pInFC, sOutFName, dCutOff)
    End Function

    ''' <summary>
    ''' Writes the TIN edges in hEdges as two-point lines with sfid (order), fromnode and tonode (the
    ''' TIN vertex numbers) and length. bDirected keeps each line in its half-edge's direction;
    ''' without bBothHalves an edge whose twin was already written is skipped.
    ''' </summary>
    Private Function ConnectRoadPtsFeatClass(ByVal pTin As Tin, ByVal hEdges As List(Of clsHEdge), ByVal sOutFName As String, ByVal sr As ISpatialReference,
                                             ByVal bDirected As Boolean, ByVal bBothHalves As Boolean) As IFeatureClass
        Dim done As New HashSet(Of clsHEdge)
        Dim rows As New List(Of Object())
        For Each he As clsHEdge In hEdges
            If he Is Nothing OrElse he.twinHE Is Nothing OrElse done.Contains(he) Then Continue For
            If Not bBothHalves Then done.Add(he.twinHE)
            done.Add(he)
            Dim pLine As IPolyline = pTin.BuildEdgePolyline(he, bDirected)
            If pLine Is Nothing Then Continue For
            Dim iFrom As Integer = If(bDirected, he.twinHE.TargetVertex, he.TargetVertex)
            Dim iTo As Integer = If(bDirected, he.TargetVertex, he.twinHE.TargetVertex)
            rows.Add(New Object() {pLine, rows.Count, iFrom, iTo, pLine.Length})
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolyline, sr, "sfid:I,fromnode:I,tonode:I,length:D", rows)
    End Function

    ''' <summary>
    ''' Writes the TIN's data points and, along each edge in hEdges, new points no more than dMinGap
    ''' apart (ADDED 1 marks them).
    ''' </summary>
    Private Function densifyPointsFeatClass(ByVal pTin As Tin, ByVal hEdges As List(Of clsHEdge), ByVal sOutFName As String, ByVal sr As ISpatialReference, ByVal dMinGap As Double) As IFeatureClass
        Dim rows As List(Of Object()) = VertexRows(pTin)
        Dim done As New HashSet(Of clsHEdge)
        For Each he As clsHEdge In hEdges
            If he Is Nothing OrElse he.twinHE Is Nothing OrElse done.Contains(he) Then Continue For
            done.Add(he) : done.Add(he.twinHE)
            Dim a As clsVertex = pTin.vList(he.twinHE.TargetVertex - 1), b As clsVertex = pTin.vList(he.TargetVertex - 1)
            Dim n As Integer = If(dMinGap > 0, CInt(Math.Ceiling(Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2) / dMinGap)), 1)
            For k As Integer = 1 To n - 1
                Dim t As Double = k / n
                rows.Add(New Object() {FeatureClassBuilder2.NewPoint(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), a.Z + t * (b.Z - a.Z)), 1})
            Next
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPoint, sr, "ADDED:I", rows, True)
    End Function

    ''' <summary>Writes the data points left in the TIN after weeding.</summary>
    Private Function formConnectFC(ByVal pTin As Tin, ByVal sOutFName As String, ByVal sr As ISpatialReference) As IFeatureClass
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPoint, sr, "ADDED:I", VertexRows(pTin), True)
    End Function

    ''' <summary>A 3D point row (ADDED 0) for each data vertex of the TIN (the first four are its frame).</summary>
    Private Function VertexRows(ByVal pTin As Tin) As List(Of Object())
        Dim rows As New List(Of Object())
        For i As Integer = 4 To pTin.vList.Count - 1
            Dim v As clsVertex = pTin.vList(i)
            If v.Edge IsNot Nothing Then rows.Add(New Object() {FeatureClassBuilder2.NewPoint(v.X, v.Y, v.Z), 0})
        Next
        Return rows
    End Function

End Module
End Namespace 'App
