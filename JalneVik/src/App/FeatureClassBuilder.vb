Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>
''' Builds polyline and polygon outputs: densify, generalize, flip, export, clean (node, dangles,
''' pseudo nodes, contour gaps), smooth, split, and line and Z characteristics. Each job writes a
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
    Public Function OpenFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bDown As Boolean) As IFeatureClass
        Return FlipLines(pInFC, sOutFName, bDown, False)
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
    Public Function GeneralizePolygonClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dTolerance As Double, ByVal sOIDName As Object) As IFeatureClass
        Return Generalize(pInFC, sOutFName, dTolerance)
    End Function

    ''' <summary>Copies a class with its rows to sOutFName in the output's format.</summary>
    Public Function ExportLayerToFormat(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal pMessages As Object, ByVal pOptions As Object) As IFeatureClass
        Return FieldHelper.ConvertToFeatureClass(pInFC, sOutFName)
    End Function
#Region "Line network"
    ''' <summary>
    ''' A line of an output: its vertices (or a whole shape), the input feature whose attributes it
    ''' takes, the values that differ from that feature's, and the features merged into it.
    ''' </summary>
    Friend Class LinePiece
        Public Pts As List(Of IPoint)
        Public Source As IFeature
        Public Shape As IGeometry
        Public Values As New Dictionary(Of String, Object)
        Public Members As New List(Of IFeature)
    End Class

    ''' <summary>Moves points onto the first point kept within the tolerance (found through a grid of cells as large as the tolerance).</summary>
    Private Class Snapper
        Private ReadOnly m_Tol As Double
        Private ReadOnly m_Cells As New Dictionary(Of String, List(Of IPoint))
        Public Sub New(ByVal dTol As Double)
            m_Tol = Math.Max(dTol, 0.000000001)
        End Sub
        Public Function Snap(ByVal p As IPoint) As IPoint
            Dim cx As Long = CLng(Math.Floor(p.X / m_Tol)), cy As Long = CLng(Math.Floor(p.Y / m_Tol))
            Dim cell As List(Of IPoint) = Nothing
            For dx As Long = -1 To 1
                For dy As Long = -1 To 1
                    If m_Cells.TryGetValue((cx + dx) & " " & (cy + dy), cell) Then
                        For Each q As IPoint In cell
                            If Dist(p, q) <= m_Tol Then Return FeatureClassBuilder2.NewPoint(q.X, q.Y, p.Z)
                        Next
                    End If
                Next
            Next
            If Not m_Cells.TryGetValue(cx & " " & cy, cell) Then
                cell = New List(Of IPoint)
                m_Cells.Add(cx & " " & cy, cell)
            End If
            cell.Add(p)
            Return FeatureClassBuilder2.NewPoint(p.X, p.Y, p.Z)
        End Function
    End Class

    Private Function Key(ByVal p As IPoint) As String
        Return p.X.ToString("R") & " " & p.Y.ToString("R")
    End Function

    Private Function Dist(ByVal a As IPoint, ByVal b As IPoint) As Double
        Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
    End Function

    Private Function LengthOf(ByVal pts As IList(Of IPoint)) As Double
        Return Enumerable.Range(1, Math.Max(0, pts.Count - 1)).Sum(Function(k) Dist(pts(k - 1), pts(k)))
    End Function

    ''' <summary>The parts of a polyline or polygon as lists of vertex copies.</summary>
    Friend Function PartsOf(ByVal pShape As IGeometry) As List(Of List(Of IPoint))
        Dim result As New List(Of List(Of IPoint))
        Dim pColl As IGeometryCollection = TryCast(pShape, IGeometryCollection)
        If pColl Is Nothing OrElse TypeOf pShape Is IMultipoint Then Return result
        For i As Integer = 0 To pColl.GeometryCount - 1
            result.Add(FeatureClassBuilder2.Vertices(pColl.Geometry(i)).Select(Function(q) FeatureClassBuilder2.NewPoint(q.X, q.Y, q.Z)).ToList())
        Next
        Return result
    End Function

    ''' <summary>Every part of every line of a class as a piece of its feature.</summary>
    Private Function PiecesOf(ByVal pFC As IFeatureClass) As List(Of LinePiece)
        Dim result As New List(Of LinePiece)
        For Each pFeature As IFeature In FeatureClassBuilder2.Features(pFC)
            For Each pts As List(Of IPoint) In PartsOf(pFeature.ShapeCopy)
                If pts.Count > 1 Then result.Add(New LinePiece With {.Pts = pts, .Source = pFeature, .Members = New List(Of IFeature) From {pFeature}})
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Writes the pieces to sOutFName with the input's fields (through TransformFeatures, in the
    ''' input's order): each takes its source feature's values, then its own Values.
    ''' </summary>
    Private Function WritePieces(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal pieces As IEnumerable(Of LinePiece), Optional ByVal eType As esriGeometryType = esriGeometryType.esriGeometryPolyline) As IFeatureClass
        Dim bySource = pieces.Where(Function(p) p.Shape IsNot Nothing OrElse p.Pts.Count > 1).ToLookup(Function(p) p.Source.OID)
        Dim order As New List(Of LinePiece)
        Dim pOutFC As IFeatureClass = FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, eType, Function(f As IFeature, g As IGeometry)
                                                                                                         order.AddRange(bySource(f.OID))
                                                                                                         Return bySource(f.OID).Select(Function(p) If(p.Shape, CType(FeatureClassBuilder2.PolylineFrom(p.Pts), IGeometry))).ToList()
                                                                                                     End Function)
        If pOutFC Is Nothing OrElse order.All(Function(p) p.Values.Count = 0) Then Return pOutFC
        Dim pCursor As IFeatureCursor = pOutFC.Update(Nothing, False)
        For Each p As LinePiece In order
            Dim pFeature As IFeature = pCursor.NextFeature
            For Each kv As KeyValuePair(Of String, Object) In p.Values
                Dim i As Integer = pOutFC.FindField(kv.Key)
                If i >= 0 Then pFeature.Value(i) = kv.Value
            Next
            pCursor.UpdateFeature(pFeature)
        Next
        Return pOutFC
    End Function

    ''' <summary>
    ''' Where segments ab and cd meet: their crossing, and each end of one lying within dTol of the
    ''' other (which gives the ends of an overlap). Each as {position along ab, along cd (0 to 1), x, y}.
    ''' </summary>
    Private Function SegmentMeets(ByVal a As IPoint, ByVal b As IPoint, ByVal c As IPoint, ByVal d As IPoint, ByVal dTol As Double) As List(Of Double())
        Dim result As New List(Of Double())
        Dim rx As Double = b.X - a.X, ry As Double = b.Y - a.Y, sx As Double = d.X - c.X, sy As Double = d.Y - c.Y
        Dim den As Double = rx * sy - ry * sx
        If Math.Abs(den) > 0.000000000001 * (rx * rx + ry * ry + sx * sx + sy * sy) Then
            Dim t As Double = ((c.X - a.X) * sy - (c.Y - a.Y) * sx) / den, u As Double = ((c.X - a.X) * ry - (c.Y - a.Y) * rx) / den
            If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1 Then result.Add(New Double() {t, u, a.X + t * rx, a.Y + t * ry})
        End If
        Dim along = Function(p As IPoint, q0 As IPoint, q1 As IPoint) As Double
                        Dim l2 As Double = (q1.X - q0.X) ^ 2 + (q1.Y - q0.Y) ^ 2
                        Dim t As Double = If(l2 = 0, 0, Math.Min(1, Math.Max(0, ((p.X - q0.X) * (q1.X - q0.X) + (p.Y - q0.Y) * (q1.Y - q0.Y)) / l2)))
                        Return If(Dist(p, FeatureClassBuilder2.NewPoint(q0.X + t * (q1.X - q0.X), q0.Y + t * (q1.Y - q0.Y))) <= dTol, t, -1)
                    End Function
        For k As Integer = 0 To 1
            Dim u As Double = along(If(k = 0, c, d), a, b)
            If u >= 0 Then result.Add(New Double() {u, k, If(k = 0, c, d).X, If(k = 0, c, d).Y})
            Dim t As Double = along(If(k = 0, a, b), c, d)
            If t >= 0 Then result.Add(New Double() {k, t, If(k = 0, a, b).X, If(k = 0, a, b).Y})
        Next
        Return result
    End Function

    ''' <summary>
    ''' Nodes the lines: vertices within dTol of one another are moved onto the first of them
    ''' (and spikes, a vertex where the line turns straight back, are dropped when bSpikes), every
    ''' two segments that cross or touch get a vertex there, and each line is cut at every node: an
    ''' end of a line, or a vertex that lines or parts share. Z is kept.
    ''' </summary>
    Private Function Planarize(ByVal lines As List(Of LinePiece), ByVal dTol As Double, Optional ByVal bSpikes As Boolean = False) As List(Of LinePiece)
        Dim snap As New Snapper(dTol)
        For Each l As LinePiece In lines
            l.Pts = Dedupe(l.Pts.Select(Function(p) snap.Snap(p)))
            Dim k As Integer = 1
            Do While bSpikes AndAlso k < l.Pts.Count - 1
                If Key(l.Pts(k - 1)) = Key(l.Pts(k + 1)) Then
                    l.Pts.RemoveRange(k, 2)
                    k = Math.Max(1, k - 1)
                Else
                    k += 1
                End If
            Loop
        Next
        lines = lines.Where(Function(l) l.Pts.Count > 1).ToList()
        Dim segs As New List(Of Integer())
        For li As Integer = 0 To lines.Count - 1
            For k As Integer = 0 To lines(li).Pts.Count - 2
                segs.Add(New Integer() {li, k})
            Next
        Next
        Dim extra As New Dictionary(Of String, List(Of Tuple(Of Double, IPoint)))
        Dim addAt = Sub(s As Integer(), t As Double, x As Double, y As Double)
                        Dim a As IPoint = lines(s(0)).Pts(s(1)), b As IPoint = lines(s(0)).Pts(s(1) + 1)
                        Dim q As IPoint = snap.Snap(FeatureClassBuilder2.NewPoint(x, y))
                        If Key(q) = Key(a) OrElse Key(q) = Key(b) Then Return
                        Dim id As String = s(0) & ":" & s(1)
                        If Not extra.ContainsKey(id) Then extra.Add(id, New List(Of Tuple(Of Double, IPoint)))
                        extra(id).Add(Tuple.Create(t, FeatureClassBuilder2.NewPoint(q.X, q.Y, a.Z + t * (b.Z - a.Z))))
                    End Sub
        Dim tol As Double = Math.Max(dTol, 0.000000001)
        For i As Integer = 0 To segs.Count - 1
            Dim a As IPoint = lines(segs(i)(0)).Pts(segs(i)(1)), b As IPoint = lines(segs(i)(0)).Pts(segs(i)(1) + 1)
            For j As Integer = i + 1 To segs.Count - 1
                Dim c As IPoint = lines(segs(j)(0)).Pts(segs(j)(1)), d As IPoint = lines(segs(j)(0)).Pts(segs(j)(1) + 1)
                If Math.Max(c.X, d.X) < Math.Min(a.X, b.X) - tol OrElse Math.Min(c.X, d.X) > Math.Max(a.X, b.X) + tol OrElse Math.Max(c.Y, d.Y) < Math.Min(a.Y, b.Y) - tol OrElse Math.Min(c.Y, d.Y) > Math.Max(a.Y, b.Y) + tol Then Continue For
                For Each m As Double() In SegmentMeets(a, b, c, d, tol)
                    addAt(segs(i), m(0), m(2), m(3))
                    addAt(segs(j), m(1), m(2), m(3))
                Next
            Next
        Next
        Dim count As New Dictionary(Of String, Integer), ends As New HashSet(Of String)
        For li As Integer = 0 To lines.Count - 1
            Dim l As LinePiece = lines(li), pts As New List(Of IPoint)
            For k As Integer = 0 To l.Pts.Count - 1
                pts.Add(l.Pts(k))
                If extra.ContainsKey(li & ":" & k) Then pts.AddRange(extra(li & ":" & k).OrderBy(Function(x) x.Item1).Select(Function(x) x.Item2))
            Next
            l.Pts = Dedupe(pts)
            ends.Add(Key(l.Pts(0)))
            ends.Add(Key(l.Pts(l.Pts.Count - 1)))
            For Each p As IPoint In l.Pts
                count(Key(p)) = If(count.ContainsKey(Key(p)), count(Key(p)), 0) + 1
            Next
        Next
        Dim result As New List(Of LinePiece)
        For Each l As LinePiece In lines
            Dim cur As New List(Of IPoint) From {l.Pts(0)}
            For k As Integer = 1 To l.Pts.Count - 1
                cur.Add(l.Pts(k))
                If k = l.Pts.Count - 1 OrElse ends.Contains(Key(l.Pts(k))) OrElse count(Key(l.Pts(k))) > 1 Then
                    result.Add(New LinePiece With {.Pts = cur, .Source = l.Source, .Members = l.Members})
                    cur = New List(Of IPoint) From {l.Pts(k)}
                End If
            Next
        Next
        Return result
    End Function

    ''' <summary>The points without repeats of the one before.</summary>
    Private Function Dedupe(ByVal pts As IEnumerable(Of IPoint)) As List(Of IPoint)
        Dim result As New List(Of IPoint)
        For Each p As IPoint In pts
            If result.Count = 0 OrElse Key(result(result.Count - 1)) <> Key(p) Then result.Add(p)
        Next
        Return result
    End Function

    ''' <summary>How many line ends meet at each node.</summary>
    Private Function Degrees(ByVal lines As IEnumerable(Of LinePiece)) As Dictionary(Of String, Integer)
        Dim deg As New Dictionary(Of String, Integer)
        For Each l As LinePiece In lines
            For Each p As IPoint In {l.Pts(0), l.Pts(l.Pts.Count - 1)}
                deg(Key(p)) = If(deg.ContainsKey(Key(p)), deg(Key(p)), 0) + 1
            Next
        Next
        Return deg
    End Function

    ''' <summary>The vertices of a line the same either way round, as one text.</summary>
    Private Function EdgeKey(ByVal l As LinePiece) As String
        Dim f As String = String.Join(";", l.Pts.Select(Function(p) Key(p)))
        Dim r As String = String.Join(";", l.Pts.AsEnumerable().Reverse().Select(Function(p) Key(p)))
        Return If(String.CompareOrdinal(f, r) < 0, f, r)
    End Function

    ''' <summary>The point of segment ab nearest p, and its position along ab (0 to 1).</summary>
    Private Function Nearest(ByVal p As IPoint, ByVal a As IPoint, ByVal b As IPoint, ByRef t As Double) As IPoint
        Dim l2 As Double = (b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2
        t = If(l2 = 0, 0, Math.Min(1, Math.Max(0, ((p.X - a.X) * (b.X - a.X) + (p.Y - a.Y) * (b.Y - a.Y)) / l2)))
        Return FeatureClassBuilder2.NewPoint(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), a.Z + t * (b.Z - a.Z))
    End Function
#End Region

#Region "Cleaning lines"
    ''' <summary>
    ''' Clean polylines: the lines are noded within dFuzzy (vertices snapped, spikes dropped, a
    ''' vertex where lines cross or touch) and cut at the nodes; of pieces lying on one another one
    ''' is kept, the others go to sDuplicatesFName (returned in pDuplicatesFC) when bDuplicates.
    ''' </summary>
    Public Function CleanPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sMode As Object, ByVal dFuzzy As Double, ByVal sOIDName As Object, ByVal bFlag As Object, ByVal bDuplicates As Boolean, ByVal sDuplicatesFName As String, ByRef pDuplicatesFC As IFeatureClass) As IFeatureClass
        Dim seen As New HashSet(Of String), kept As New List(Of LinePiece), dups As New List(Of LinePiece)
        For Each e As LinePiece In Planarize(PiecesOf(pInFC), dFuzzy, True)
            If seen.Add(EdgeKey(e)) Then kept.Add(e) Else dups.Add(e)
        Next
        Dim pOutFC As IFeatureClass = WritePieces(pInFC, sOutFName, kept)
        If pOutFC IsNot Nothing AndAlso bDuplicates AndAlso Len(Trim(sDuplicatesFName)) > 0 Then pDuplicatesFC = WritePieces(pInFC, sDuplicatesFName, dups)
        Return pOutFC
    End Function
    Public Function SpikeClean(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sMode As Object, ByVal dFuzzy As Double, ByVal sOIDName As Object, ByVal bFlag As Object, ByVal bDuplicates As Boolean, ByVal sDuplicatesFName As String, ByRef pDuplicatesFC As IFeatureClass) As IFeatureClass
        Return CleanPolylines(pInFC, sOutFName, sMode, dFuzzy, sOIDName, bFlag, bDuplicates, sDuplicatesFName, pDuplicatesFC)
    End Function

    ''' <summary>Renode: the lines cut where they cross or touch one another, with their attributes.</summary>
    Public Function Renode(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Return WritePieces(pInFC, sOutFName, Planarize(PiecesOf(pInFC), 0))
    End Function
    Public Function CreateFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Return Renode(pInFC, sOutFName)
    End Function
    Public Function CreateRenodeFromObjWithAttr(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        Return Renode(pInFC, sOutFName)
    End Function

    ''' <summary>
    ''' Clean dangles: the lines are noded within dFuzzy; a dangling piece (one end free, the other
    ''' on a node) shorter than dDanglingTol is removed; then each free end moves onto the closest
    ''' node within dDanglingTol (bClosestNode), or is extended to the nearest line within it
    ''' (bNearest), and the lines are noded again.
    ''' </summary>
    Public Function CleanDangles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDanglingTol As Double, ByVal bClosestNode As Boolean, ByVal bNearest As Boolean, ByVal dFuzzy As Double) As IFeatureClass
        Dim edges As List(Of LinePiece) = Planarize(PiecesOf(pInFC), dFuzzy)
        Dim deg As Dictionary(Of String, Integer) = Degrees(edges)
        edges.RemoveAll(Function(e) (deg(Key(e.Pts(0))) = 1 Xor deg(Key(e.Pts(e.Pts.Count - 1))) = 1) AndAlso LengthOf(e.Pts) < dDanglingTol)
        If bClosestNode OrElse bNearest Then
            deg = Degrees(edges)
            For Each e As LinePiece In edges
                For Each bStart As Boolean In {True, False}
                    Dim iEnd As Integer = If(bStart, 0, e.Pts.Count - 1), p As IPoint = e.Pts(iEnd)
                    If deg(Key(p)) <> 1 Then Continue For
                    Dim best As IPoint = Nothing, dBest As Double = dDanglingTol
                    For Each o As LinePiece In edges
                        If bClosestNode Then
                            For Each q As IPoint In {o.Pts(0), o.Pts(o.Pts.Count - 1)}
                                If Not (o Is e) AndAlso Dist(p, q) <= dBest Then best = q : dBest = Dist(p, q)
                            Next
                        ElseIf Not (o Is e) Then
                            For k As Integer = 1 To o.Pts.Count - 1
                                Dim t As Double, q As IPoint = Nearest(p, o.Pts(k - 1), o.Pts(k), t)
                                If Dist(p, q) <= dBest Then best = q : dBest = Dist(p, q)
                            Next
                        End If
                    Next
                    If best Is Nothing Then Continue For
                    If bClosestNode Then e.Pts(iEnd) = FeatureClassBuilder2.NewPoint(best.X, best.Y, p.Z) Else e.Pts.Insert(If(bStart, 0, e.Pts.Count), best)
                Next
            Next
            edges = Planarize(edges, 0)
        End If
        Return WritePieces(pInFC, sOutFName, edges)
    End Function
    Public Function DetectGraphicsFromDangles(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDanglingTol As Double, ByVal bClosestNode As Boolean, ByVal bNearest As Boolean, ByVal dFuzzy As Double) As IFeatureClass
        Return CleanDangles(pInFC, sOutFName, dDanglingTol, bClosestNode, bNearest, dFuzzy)
    End Function

    ''' <summary>True when the rule text is the rule id's text (alone or followed by a partner field).</summary>
    Private Function RuleIs(ByVal sRule As String, ByVal id As Object) As Boolean
        Return sRule IsNot Nothing AndAlso sRule.StartsWith(ResourceLoader.GetString(id))
    End Function

    ''' <summary>The partner field of a paired rule: what follows the rule text and its separator.</summary>
    Private Function Partner(ByVal sRule As String, ByVal id As Integer) As String
        Dim s As String = sRule.Substring(ResourceLoader.GetString(id).Length)
        If s.StartsWith(ResourceLoader.GetString(63065)) Then s = s.Substring(ResourceLoader.GetString(63065).Length)
        Return s.Trim()
    End Function

    ''' <summary>
    ''' The value of field sField for lines merged from the members, by the rule the wizards offer:
    ''' 114720 sum, 114705 smallest, 114690 largest, 114681 the last member's, 115592 the longest
    ''' member's, 186611 the mean weighted by the partner field, 115611 the value of the member with
    ''' the largest partner value; any other rule keeps the first member's value.
    ''' </summary>
    Friend Function MergedValue(ByVal pFC As IFeatureClass, ByVal sRule As String, ByVal sField As String, ByVal members As List(Of IFeature)) As Object
        Dim i As Integer = pFC.FindField(sField)
        Dim num = Function(f As IFeature, j As Integer) If(j >= 0 AndAlso IsNumeric(f.Value(j)), CDbl(f.Value(j)), 0.0)
        Dim nums As List(Of Double) = members.Select(Function(f) num(f, i)).ToList()
        If RuleIs(sRule, 114720) Then Return nums.Sum()
        If RuleIs(sRule, 114705) Then Return nums.Min()
        If RuleIs(sRule, 114690) Then Return nums.Max()
        If RuleIs(sRule, 114681) Then Return members(members.Count - 1).Value(i)
        If RuleIs(sRule, 115592) Then Return members.OrderByDescending(Function(f) CType(f.Shape, ICurve).Length).First().Value(i)
        If RuleIs(sRule, 186611) OrElse RuleIs(sRule, 115611) Then
            Dim id As Integer = If(RuleIs(sRule, 186611), 186611, 115611)
            Dim j As Integer = pFC.FindField(Partner(sRule, id))
            If j < 0 Then Return members(0).Value(i)
            If id = 115611 Then Return members.OrderByDescending(Function(f) num(f, j)).First().Value(i)
            Dim w As Double = members.Sum(Function(f) num(f, j))
            Return If(w = 0, nums.Average(), members.Sum(Function(f) num(f, i) * num(f, j)) / w)
        End If
        Return members(0).Value(i)
    End Function

    ''' <summary>
    ''' Clean pseudo nodes: two lines that alone meet at a node, with equal values in the dissolve
    ''' fields, are merged into one, repeatedly; the merged line's fields follow updateRules (see
    ''' MergedValue).
    ''' </summary>
    Public Function CleanPseudoNodes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dissolveFields As IEnumerable(Of String), ByVal updateRules As IDictionary(Of String, String)) As IFeatureClass
        Dim lines As List(Of LinePiece) = PiecesOf(pInFC)
        Dim idx As List(Of Integer) = If(dissolveFields, New String() {}).Select(Function(n) pInFC.FindField(n)).Where(Function(n) n >= 0).ToList()
        Dim ends As New Dictionary(Of String, List(Of LinePiece))
        For Each l As LinePiece In lines
            For Each p As IPoint In {l.Pts(0), l.Pts(l.Pts.Count - 1)}
                If Not ends.ContainsKey(Key(p)) Then ends.Add(Key(p), New List(Of LinePiece))
                ends(Key(p)).Add(l)
            Next
        Next
        For Each sKey As String In ends.Keys.ToList()
            Dim at As List(Of LinePiece) = ends(sKey)
            If at.Count <> 2 OrElse at(0) Is at(1) Then Continue For
            Dim a As LinePiece = at(0), b As LinePiece = at(1)
            If Not idx.All(Function(i) Object.Equals(a.Source.Value(i), b.Source.Value(i))) Then Continue For
            If Key(a.Pts(0)) = sKey Then a.Pts.Reverse()
            If Key(b.Pts(b.Pts.Count - 1)) = sKey Then b.Pts.Reverse()
            Dim other As List(Of LinePiece) = ends(Key(b.Pts(b.Pts.Count - 1)))
            other(other.IndexOf(b)) = a
            a.Pts.AddRange(b.Pts.Skip(1))
            a.Members = a.Members.Concat(b.Members).ToList()
            lines.Remove(b)
        Next
        For Each l As LinePiece In lines.Where(Function(x) x.Members.Count > 1)
            For Each kv As KeyValuePair(Of String, String) In If(updateRules, New Dictionary(Of String, String))
                If pInFC.FindField(kv.Key) >= 0 Then l.Values(kv.Key) = MergedValue(pInFC, kv.Value, kv.Key, l.Members)
            Next
        Next
        Return WritePieces(pInFC, sOutFName, lines)
    End Function
    Public Function CreateOutput(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dissolveFields As IEnumerable(Of String), ByVal updateRules As IDictionary(Of String, String)) As IFeatureClass
        Return CleanPseudoNodes(pInFC, sOutFName, dissolveFields, updateRules)
    End Function

    ''' <summary>
    ''' Clean contour gaps: open contours of equal elevation (field sElevationField, else the first
    ''' vertex's Z) whose ends lie at most dMaxGap apart are joined, nearest ends first; a contour
    ''' whose own ends are that close is closed.
    ''' </summary>
    Public Function CleanContourGaps(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sElevationField As String, ByVal dMaxGap As Double) As IFeatureClass
        Dim lines As List(Of LinePiece) = PiecesOf(pInFC)
        Dim iZ As Integer = pInFC.FindField(If(sElevationField, ""))
        Dim level = Function(l As LinePiece) CStr(If(iZ >= 0, If(l.Source.Value(iZ), "").ToString(), l.Pts(0).Z.ToString("R")))
        Do
            Dim open As List(Of LinePiece) = lines.Where(Function(l) Key(l.Pts(0)) <> Key(l.Pts(l.Pts.Count - 1))).ToList()
            Dim best As Tuple(Of LinePiece, Integer, LinePiece, Integer) = Nothing, dBest As Double = dMaxGap
            For ia As Integer = 0 To open.Count - 1
                For ib As Integer = ia To open.Count - 1
                    Dim a As LinePiece = open(ia), b As LinePiece = open(ib)
                    If level(a) <> level(b) OrElse (a Is b AndAlso a.Pts.Count < 3) Then Continue For
                    For Each ea As Integer In {0, a.Pts.Count - 1}
                        For Each eb As Integer In {0, b.Pts.Count - 1}
                            If (a Is b AndAlso ea >= eb) OrElse Dist(a.Pts(ea), b.Pts(eb)) > dBest Then Continue For
                            best = Tuple.Create(a, ea, b, eb) : dBest = Dist(a.Pts(ea), b.Pts(eb))
                        Next
                    Next
                Next
            Next
            If best Is Nothing Then Exit Do
            Dim la As LinePiece = best.Item1, lb As LinePiece = best.Item3
            If la Is lb Then
                la.Pts.Add(FeatureClassBuilder2.NewPoint(la.Pts(0).X, la.Pts(0).Y, la.Pts(0).Z))
            Else
                If best.Item2 = 0 Then la.Pts.Reverse()
                If best.Item4 <> 0 Then lb.Pts.Reverse()
                la.Pts.AddRange(lb.Pts)
                lines.Remove(lb)
            End If
        Loop
        Return WritePieces(pInFC, sOutFName, lines)
    End Function
    Public Function CleanContours(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sElevationField As String, ByVal dMaxGap As Double) As IFeatureClass
        Return CleanContourGaps(pInFC, sOutFName, sElevationField, dMaxGap)
    End Function

    ''' <summary>
    ''' Export nodes: a point at every place where line ends meet, when its kind is asked for
    ''' (dangling: one end, pseudo: two, regular: more), with its kind, its number of line ends and
    ''' the values of field sLinkField (the OIDs when no such field) of the lines meeting there.
    ''' </summary>
    Public Function ExportNodes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bDangling As Boolean, ByVal bPseudo As Boolean, ByVal bRegular As Boolean, ByVal sLinkField As String) As IFeatureClass
        Dim iLink As Integer = pInFC.FindField(If(sLinkField, ""))
        Dim nodes As New Dictionary(Of String, List(Of Object)), at As New Dictionary(Of String, IPoint)
        For Each l As LinePiece In PiecesOf(pInFC)
            For Each p As IPoint In {l.Pts(0), l.Pts(l.Pts.Count - 1)}
                If Not nodes.ContainsKey(Key(p)) Then nodes.Add(Key(p), New List(Of Object)) : at.Add(Key(p), p)
                nodes(Key(p)).Add(If(iLink >= 0, l.Source.Value(iLink), l.Source.OID))
            Next
        Next
        Dim rows = nodes.Where(Function(kv) If(kv.Value.Count = 1, bDangling, If(kv.Value.Count = 2, bPseudo, bRegular))).Select(Function(kv) New Object() {
            FeatureClassBuilder2.NewPoint(at(kv.Key).X, at(kv.Key).Y), If(kv.Value.Count = 1, "Dangling", If(kv.Value.Count = 2, "Pseudo", "Regular")), kv.Value.Count,
            Left(String.Join(",", kv.Value.Select(Function(v) Convert.ToString(v))), 100)})
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPoint, CType(pInFC, IGeoDataset).SpatialReference, "NODE_TYPE:S,DEGREE:I,LINKS:S", rows.ToList())
    End Function
    Public Function CreateExportNodes(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bDangling As Boolean, ByVal bPseudo As Boolean, ByVal bRegular As Boolean, ByVal sLinkField As String) As IFeatureClass
        Return ExportNodes(pInFC, sOutFName, bDangling, bPseudo, bRegular, sLinkField)
    End Function
#End Region

#Region "Smoothing"
    ''' <summary>
    ''' Smooths polylines or polygons: each part (after densifying to dDensify when above 0) becomes
    ''' a B-spline (sType 59409: degree iFreedom - 1, iSmoothness points a segment), a tension
    ''' spline through the vertices (60267: tension from iFreedom, 3 none to 10 most) or cubic
    ''' Bezier pieces through the vertices (any other type); then it is generalized by dGeneralize
    ''' when above 0. Open lines keep their ends; a closed line is smoothed round unless bKeepNodes.
    ''' </summary>
    Public Function SmoothLines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As String, ByVal iSmoothness As Integer, ByVal iFreedom As Integer, ByVal bKeepNodes As Boolean, ByVal dDensify As Double, ByVal dGeneralize As Double) As IFeatureClass
        Return FeatureClassBuilder2.TransformFeatures(pInFC, sOutFName, pInFC.ShapeType, Function(g)
                                                                                            If dDensify > 0 Then CType(g, IPolycurve).Densify(dDensify, 0)
                                                                                            Dim bPolygon As Boolean = TypeOf g Is IPolygon
                                                                                            Dim pOut As IGeometry = If(bPolygon, CType(New Polygon, IGeometry), New Polyline)
                                                                                            For Each pts As List(Of IPoint) In PartsOf(g)
                                                                                                Dim bClosed As Boolean = bPolygon OrElse (Not bKeepNodes AndAlso pts.Count > 3 AndAlso Key(pts(0)) = Key(pts(pts.Count - 1)))
                                                                                                CType(pOut, IGeometryCollection).AddGeometry(FeatureClassBuilder2.PolylineFrom(SmoothPoints(pts, sType, iSmoothness, iFreedom, bClosed)))
                                                                                            Next
                                                                                            pOut.SpatialReference = g.SpatialReference
                                                                                            If dGeneralize > 0 Then CType(pOut, IPolycurve).Generalize(dGeneralize)
                                                                                            Return New IGeometry() {pOut}
                                                                                        End Function)
    End Function
    Public Function SmoothFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As String, ByVal iSmoothness As Integer, ByVal iFreedom As Integer, ByVal bKeepNodes As Boolean, ByVal dDensify As Double, ByVal dGeneralize As Double) As IFeatureClass
        Return SmoothLines(pInFC, sOutFName, sType, iSmoothness, iFreedom, bKeepNodes, dDensify, dGeneralize)
    End Function
    Public Function TSplineConversion(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As String, ByVal iSmoothness As Integer, ByVal iFreedom As Integer, ByVal bKeepNodes As Boolean, ByVal dDensify As Double, ByVal dGeneralize As Double) As IFeatureClass
        Return SmoothLines(pInFC, sOutFName, sType, iSmoothness, iFreedom, bKeepNodes, dDensify, dGeneralize)
    End Function
    Public Function CreateTightFeatureClassfromNS(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As String, ByVal iSmoothness As Integer, ByVal iFreedom As Integer, ByVal bKeepNodes As Boolean, ByVal dDensify As Double, ByVal dGeneralize As Double) As IFeatureClass
        Return SmoothLines(pInFC, sOutFName, sType, iSmoothness, iFreedom, bKeepNodes, dDensify, dGeneralize)
    End Function
    Public Function BuildSmoothedFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sType As String, ByVal iSmoothness As Integer, ByVal iFreedom As Integer, ByVal bKeepNodes As Boolean, ByVal dDensify As Double, ByVal dGeneralize As Double) As IFeatureClass
        Return SmoothLines(pInFC, sOutFName, sType, iSmoothness, iFreedom, bKeepNodes, dDensify, dGeneralize)
    End Function

    ''' <summary>The smoothed vertices of one part (see SmoothLines); a closed part stays closed.</summary>
    Private Function SmoothPoints(ByVal pts As List(Of IPoint), ByVal sType As String, ByVal iSmooth As Integer, ByVal iFree As Integer, ByVal bClosed As Boolean) As List(Of IPoint)
        Dim c As List(Of Double()) = pts.Select(Function(p) New Double() {p.X, p.Y, p.Z}).ToList()
        If bClosed Then c.RemoveAt(c.Count - 1)
        Dim n As Integer = c.Count, nS As Integer = Math.Max(iSmooth, 1), segs As Integer = If(bClosed, c.Count, c.Count - 1)
        If n < 3 Then Return pts
        Dim result As New List(Of Double())
        If sType = ResourceLoader.GetString(59409) Then
            Dim p As Integer = Math.Max(1, Math.Min(iFree - 1, n - 1))
            Dim knots As Double()
            If bClosed Then
                c.AddRange(c.Take(p).ToList())
                knots = Enumerable.Range(0, c.Count + p + 1).Select(Function(k) CDbl(k)).ToArray()
            Else
                knots = Enumerable.Range(0, n + p + 1).Select(Function(k) CDbl(Math.Min(Math.Max(k - p, 0), n - p))).ToArray()
            End If
            Dim u0 As Double = If(bClosed, p, 0), u1 As Double = If(bClosed, n + p, n - p)
            For k As Integer = 0 To segs * nS
                result.Add(DeBoor(c, knots, p, u0 + (u1 - u0) * k / (segs * nS)))
            Next
        Else
            Dim tension As Double = If(sType = ResourceLoader.GetString(60267), Math.Min(Math.Max(iFree - 3, 0), 7) / 10.0, 0)
            Dim at = Function(i As Integer) c(If(bClosed, (i + n) Mod n, Math.Min(Math.Max(i, 0), n - 1)))
            For i As Integer = 0 To segs - 1
                Dim p0 As Double() = at(i - 1), p1 As Double() = at(i), p2 As Double() = at(i + 1), p3 As Double() = at(i + 2)
                For s As Integer = 0 To nS - 1
                    Dim t As Double = s / nS
                    Dim h1 As Double = 2 * t ^ 3 - 3 * t ^ 2 + 1, h2 As Double = 3 * t ^ 2 - 2 * t ^ 3, h3 As Double = t ^ 3 - 2 * t ^ 2 + t, h4 As Double = t ^ 3 - t ^ 2
                    result.Add(Enumerable.Range(0, 3).Select(Function(d) h1 * p1(d) + h2 * p2(d) + (1 - tension) * ((p2(d) - p0(d)) / 2 * h3 + (p3(d) - p1(d)) / 2 * h4)).ToArray())
                Next
            Next
            result.Add(at(segs))
        End If
        Return result.Select(Function(d) FeatureClassBuilder2.NewPoint(d(0), d(1), d(2))).ToList()
    End Function

    ''' <summary>The point at parameter u of the B-spline of degree p with control points ctrl and the given knots (de Boor).</summary>
    Private Function DeBoor(ByVal ctrl As List(Of Double()), ByVal knots As Double(), ByVal p As Integer, ByVal u As Double) As Double()
        Dim k As Integer = p
        Do While k < ctrl.Count - 1 AndAlso u >= knots(k + 1)
            k += 1
        Loop
        Dim d As Double()() = Enumerable.Range(0, p + 1).Select(Function(j) CType(ctrl(j + k - p).Clone(), Double())).ToArray()
        For r As Integer = 1 To p
            For j As Integer = p To r Step -1
                Dim a As Double = (u - knots(j + k - p)) / (knots(j + 1 + k - r) - knots(j + k - p))
                For x As Integer = 0 To 2
                    d(j)(x) = (1 - a) * d(j - 1)(x) + a * d(j)(x)
                Next
            Next
        Next
        Return d(p)
    End Function
#End Region

#Region "Splitting"
    ''' <summary>A part's vertices from distance d0 to d1 along it (ends interpolated, with Z).</summary>
    Private Function SubLine(ByVal pts As List(Of IPoint), ByVal d0 As Double, ByVal d1 As Double) As List(Of IPoint)
        Dim result As New List(Of IPoint), run As Double = 0
        For k As Integer = 1 To pts.Count - 1
            Dim a As IPoint = pts(k - 1), b As IPoint = pts(k), l As Double = Dist(a, b)
            Dim pointAt = Function(d As Double) FeatureClassBuilder2.NewPoint(a.X + (d - run) / l * (b.X - a.X), a.Y + (d - run) / l * (b.Y - a.Y), a.Z + (d - run) / l * (b.Z - a.Z))
            If l > 0 AndAlso result.Count = 0 AndAlso d0 <= run + l Then result.Add(pointAt(Math.Max(d0, run)))
            If result.Count > 0 AndAlso d1 <= run + l Then
                If l > 0 Then result.Add(pointAt(d1))
                Exit For
            End If
            If result.Count > 0 Then result.Add(b)
            run += l
        Next
        Return Dedupe(result)
    End Function

    ''' <summary>
    ''' Cuts every part of every line at the distances fCuts gives along it. Each piece takes its
    ''' feature's values, with the split rules of updateRules: 60646 (or the tool's sum rule) a
    ''' share of the value in proportion to the piece's length, 60667 empty, any other a copy.
    ''' With pSelSet only the lines in that selection are cut and written.
    ''' </summary>
    Private Function SplitLines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal fCuts As Func(Of List(Of IPoint), IEnumerable(Of Double)), ByVal updateRules As IDictionary(Of String, String), Optional ByVal pSelSet As ISelectionSet = Nothing) As IFeatureClass
        Dim pieces As New List(Of LinePiece), ids As HashSet(Of Integer) = If(pSelSet Is Nothing, Nothing, GeometryHelper.SelectedIds(pSelSet))
        For Each l As LinePiece In PiecesOf(pInFC).Where(Function(x) ids Is Nothing OrElse ids.Contains(x.Source.OID))
            Dim total As Double = LengthOf(l.Pts), whole As Double = CType(l.Source.Shape, ICurve).Length
            Dim cuts As List(Of Double) = fCuts(l.Pts).Where(Function(d) d > 0.000000001 AndAlso d < total - 0.000000001).Distinct().OrderBy(Function(d) d).ToList()
            cuts.Add(total)
            Dim d0 As Double = 0
            For Each d1 As Double In cuts
                Dim piece As New LinePiece With {.Pts = SubLine(l.Pts, d0, d1), .Source = l.Source}
                For Each kv As KeyValuePair(Of String, String) In If(updateRules, New Dictionary(Of String, String))
                    Dim i As Integer = pInFC.FindField(kv.Key)
                    If i < 0 Then Continue For
                    If (RuleIs(kv.Value, 60646) OrElse kv.Value = My.Resources.strFichaNewField_Sum) AndAlso IsNumeric(l.Source.Value(i)) AndAlso whole > 0 Then
                        piece.Values(kv.Key) = CDbl(l.Source.Value(i)) * (d1 - d0) / whole
                    ElseIf RuleIs(kv.Value, 60667) Then
                        piece.Values(kv.Key) = Nothing
                    End If
                Next
                pieces.Add(piece)
                d0 = d1
            Next
        Next
        Return WritePieces(pInFC, sOutFName, pieces)
    End Function

    ''' <summary>The distances along a part at which its vertices lie.</summary>
    Private Function VertexDistances(ByVal pts As List(Of IPoint)) As List(Of Double)
        Return Enumerable.Range(0, pts.Count).Select(Function(k) LengthOf(pts.Take(k + 1).ToList())).ToList()
    End Function

    ''' <summary>
    ''' Split polylines by method: at every vertex (54356, the wizard's all-vertices choice, the
    ''' tool's free method), at every dValue-th vertex, into dValue parts of equal length, into parts
    ''' of about dValue length (equal) or of exactly dValue (the rest last), at vertices turning by at
    ''' least dValue degrees (the tool's angle methods), dValue from each end, or at the middle.
    ''' With pSelSet (the wizard's only-selected option) only the lines selected in it.
    ''' </summary>
    Public Function SplitPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sMethod As String, ByVal dValue As Double, ByVal updateRules As IDictionary(Of String, String), ByVal fldPairs As Object, Optional ByVal pSelSet As ISelectionSet = Nothing) As IFeatureClass
        Dim method = Function(sName As String) sMethod = ResourceLoader.GetString(sName)
        Return SplitLines(pInFC, sOutFName, Function(pts)
                                                 Dim at As List(Of Double) = VertexDistances(pts), total As Double = at(at.Count - 1)
                                                 Dim n As Integer = CInt(Math.Max(1, Math.Round(dValue)))
                                                 If method("LayerDensity_density_by58_label") Then Return at.Where(Function(d, k) k Mod Math.Max(1, n - 1) = 0)
                                                 If method("LayerDensity_density_by156_label") Then Return Enumerable.Range(1, n).Select(Function(k) total * k / n)
                                                 If method("LayerDensity_density_by160_label") AndAlso dValue > 0 Then Return SplitLengths(total, CInt(Math.Max(1, Math.Round(total / dValue))))
                                                 If method("LayerDensity_density_by162_label") AndAlso dValue > 0 Then Return Enumerable.Range(1, CInt(Math.Floor(total / dValue))).Select(Function(k) k * dValue)
                                                 If sMethod = My.Resources.strMethodparams2SnapAngles OrElse sMethod = My.Resources.strMethodparams3ChangeDirection Then
                                                     Return Enumerable.Range(1, Math.Max(0, pts.Count - 2)).Where(Function(k) TurnAngle(pts(k - 1), pts(k), pts(k + 1)) >= dValue).Select(Function(k) at(k))
                                                 End If
                                                 If sMethod = My.Resources.strMethodparams4PolylineEnds Then Return {dValue, total - dValue}
                                                 If sMethod = My.Resources.strMethodparams5PolylineMiddle Then Return {total / 2}
                                                 Return at
                                             End Function, updateRules, pSelSet)
    End Function
    Public Function ETMultiSegmentPolylines10(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sMethod As String, ByVal dValue As Double, ByVal updateRules As IDictionary(Of String, String), ByVal fldPairs As Object) As IFeatureClass
        Return SplitPolylines(pInFC, sOutFName, sMethod, dValue, updateRules, fldPairs)
    End Function

    Private Function SplitLengths(ByVal total As Double, ByVal n As Integer) As IEnumerable(Of Double)
        Return Enumerable.Range(1, n).Select(Function(k) total * k / n)
    End Function

    ''' <summary>How far the direction turns at b, in degrees (0 straight on, 180 straight back).</summary>
    Private Function TurnAngle(ByVal a As IPoint, ByVal b As IPoint, ByVal c As IPoint) As Double
        Dim d As Double = Math.Abs(Math.Atan2(c.Y - b.Y, c.X - b.X) - Math.Atan2(b.Y - a.Y, b.X - a.X)) * 180 / Math.PI
        Return If(d > 180, 360 - d, d)
    End Function

    ''' <summary>
    ''' Split polylines with a feature class: the lines are cut where they cross or touch the lines
    ''' or polygon outlines of pSplitFC, or at the points of pSplitFC lying within dSearchTol.
    ''' </summary>
    Public Function SplitPolylinesWithFeatureClass(ByVal pInFC As IFeatureClass, ByVal pSplitFC As IFeatureClass, ByVal sOutFName As String, ByVal dSearchTol As Double, ByVal updateRules As IDictionary(Of String, String), ByVal fldPairs As Object) As IFeatureClass
        Dim bPoints As Boolean = pSplitFC.ShapeType = esriGeometryType.esriGeometryPoint OrElse pSplitFC.ShapeType = esriGeometryType.esriGeometryMultipoint
        Dim cutters As New List(Of List(Of IPoint))
        For Each f As IFeature In GeometryHelper.FeatureList(pSplitFC, pInFC)
            If bPoints Then cutters.AddRange(FeatureClassBuilder2.Vertices(f.Shape).Select(Function(p) New List(Of IPoint) From {p})) Else cutters.AddRange(PartsOf(f.Shape))
        Next
        Return SplitLines(pInFC, sOutFName, Function(pts)
                                                 Dim at As List(Of Double) = VertexDistances(pts), cuts As New List(Of Double)
                                                 For k As Integer = 1 To pts.Count - 1
                                                     Dim l As Double = at(k) - at(k - 1)
                                                     For Each c As List(Of IPoint) In cutters
                                                         If bPoints Then
                                                             Dim t As Double
                                                             If Dist(c(0), Nearest(c(0), pts(k - 1), pts(k), t)) <= dSearchTol Then cuts.Add(at(k - 1) + t * l)
                                                         Else
                                                             For j As Integer = 1 To c.Count - 1
                                                                 cuts.AddRange(SegmentMeets(pts(k - 1), pts(k), c(j - 1), c(j), 0.000000001).Select(Function(m) at(k - 1) + m(0) * l))
                                                             Next
                                                         End If
                                                     Next
                                                 Next
                                                 Return cuts
                                             End Function, updateRules)
    End Function
    Public Function SplitPolylinesWithFeatures(ByVal pInFC As IFeatureClass, ByVal pSplitFC As IFeatureClass, ByVal sOutFName As String, ByVal dSearchTol As Double, ByVal updateRules As IDictionary(Of String, String), ByVal fldPairs As Object) As IFeatureClass
        Return SplitPolylinesWithFeatureClass(pInFC, pSplitFC, sOutFName, dSearchTol, updateRules, fldPairs)
    End Function
    Public Function MakeFixedSplitPolyline(ByVal pInFC As IFeatureClass, ByVal pSplitFC As IFeatureClass, ByVal sOutFName As String, ByVal dSearchTol As Double, ByVal updateRules As IDictionary(Of String, String), ByVal fldPairs As Object) As IFeatureClass
        Return SplitPolylinesWithFeatureClass(pInFC, pSplitFC, sOutFName, dSearchTol, updateRules, fldPairs)
    End Function
#End Region

#Region "Characteristics"
    ''' <summary>
    ''' Adds the fields of sFields ("NAME:D" a double, "NAME:I" an integer) to pFC where missing and
    ''' writes into them, feature by feature, the values fValues gives for its shape.
    ''' </summary>
    Private Function WriteAttributes(ByVal pFC As IFeatureClass, ByVal sFields As String, ByVal fValues As Func(Of IGeometry, Object())) As Boolean
        Try
            Dim names As String() = sFields.Split(","c)
            For Each sDef As String In names
                If Not FieldHelper.AddField(pFC, sDef.Split(":"c)(0), If(sDef.EndsWith(":I"), esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble)) Then Return False
            Next
            Dim idx As Integer() = names.Select(Function(x) pFC.FindField(x.Split(":"c)(0))).ToArray()
            Dim pCursor As IFeatureCursor = pFC.Update(Nothing, False)
            Dim pFeature As IFeature = pCursor.NextFeature
            Do While pFeature IsNot Nothing
                If pFeature.Shape IsNot Nothing AndAlso Not pFeature.Shape.IsEmpty Then
                    Dim values As Object() = fValues(pFeature.ShapeCopy)
                    For k As Integer = 0 To idx.Length - 1
                        pFeature.Value(idx(k)) = values(k)
                    Next
                    pCursor.UpdateFeature(pFeature)
                End If
                pFeature = pCursor.NextFeature
            Loop
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Z characteristics of 3D lines or polygons, into a copy sOutFName (pOutFC) when bNew, else into
    ''' pInFC itself: lowest, highest, first and last Z, 3D length, mean slope from first to last
    ''' vertex and steepest segment slope (degrees). Lengths and heights are rounded to iLinPrec
    ''' decimals, slopes to iAngPrec; a shape without Z gets dNodata throughout.
    ''' </summary>
    Public Function ZCharacteristic(ByVal pInFC As IFeatureClass, ByVal bNew As Boolean, ByVal sOutFName As String, ByRef pOutFC As IFeatureClass, ByVal sTitle As Object, ByVal iLinPrec As Integer, ByVal iAngPrec As Integer, ByVal dNodata As Double) As Boolean
        Dim pTarget As IFeatureClass = If(bNew, FieldHelper.ConvertToFeatureClass(pInFC, sOutFName), pInFC)
        If pTarget Is Nothing Then Return False
        Dim ok As Boolean = WriteAttributes(pTarget, "Z_MIN:D,Z_MAX:D,Z_START:D,Z_END:D,LENGTH_3D:D,SLOPE_AVG:D,SLOPE_MAX:D", Function(g)
                                                                                                                               Dim parts As List(Of List(Of IPoint)) = PartsOf(g)
                                                                                                                               Dim all As List(Of IPoint) = parts.SelectMany(Function(x) x).ToList()
                                                                                                                               If all.Count = 0 OrElse all.Any(Function(p) Double.IsNaN(p.Z)) Then Return Enumerable.Repeat(CObj(dNodata), 7).ToArray()
                                                                                                                               Dim segs = parts.SelectMany(Function(x) Enumerable.Range(1, x.Count - 1).Select(Function(k) New Double() {Dist(x(k - 1), x(k)), x(k).Z - x(k - 1).Z})).ToList()
                                                                                                                               Dim slope = Function(d As Double, dz As Double) Math.Round(If(d = 0, If(dz = 0, 0, 90), Math.Atan(Math.Abs(dz) / d) * 180 / Math.PI), iAngPrec)
                                                                                                                               Dim l2 As Double = segs.Sum(Function(s) s(0))
                                                                                                                               Return New Object() {Math.Round(all.Min(Function(p) p.Z), iLinPrec), Math.Round(all.Max(Function(p) p.Z), iLinPrec), Math.Round(all(0).Z, iLinPrec), Math.Round(all(all.Count - 1).Z, iLinPrec),
                                                                                                                                   Math.Round(segs.Sum(Function(s) Math.Sqrt(s(0) ^ 2 + s(1) ^ 2)), iLinPrec), slope(l2, all(all.Count - 1).Z - all(0).Z), If(segs.Count = 0, 0, segs.Max(Function(s) slope(s(0), s(1))))}
                                                                                                                           End Function)
        If ok AndAlso bNew Then pOutFC = pTarget
        Return ok
    End Function
    Public Function GetZChar(ByVal pInFC As IFeatureClass, ByVal bNew As Boolean, ByVal sOutFName As String, ByRef pOutFC As IFeatureClass, ByVal sTitle As Object, ByVal iLinPrec As Integer, ByVal iAngPrec As Integer, ByVal dNodata As Double) As Boolean
        Return ZCharacteristic(pInFC, bNew, sOutFName, pOutFC, sTitle, iLinPrec, iAngPrec, dNodata)
    End Function
    Public Function GetZCharacteristics(ByVal pInFC As IFeatureClass, ByVal bNew As Boolean, ByVal sOutFName As String, ByRef pOutFC As IFeatureClass, ByVal sTitle As Object, ByVal iLinPrec As Integer, ByVal iAngPrec As Integer, ByVal dNodata As Double) As Boolean
        Return ZCharacteristic(pInFC, bNew, sOutFName, pOutFC, sTitle, iLinPrec, iAngPrec, dNodata)
    End Function

    ''' <summary>
    ''' Polyline characteristics written into pInFC: length, vertices, parts, sinuosity (length over
    ''' the straight distance from start to end), azimuth from start to end (degrees clockwise from
    ''' north) and, when bFractal, the fractal dimension log n / (log n + log(d / L)) of n segments,
    ''' length L and largest distance d from the start; rounded to iPrecision decimals.
    ''' </summary>
    Public Function PolylineDescription(ByVal pInFC As IFeatureClass, ByVal bFractal As Boolean, ByVal iPrecision As Integer) As Boolean
        Return WriteAttributes(pInFC, "LENGTH:D,VERTICES:I,PARTS:I,SINUOSITY:D,AZIMUTH:D" & If(bFractal, ",FRACTAL:D", ""), Function(g)
                                                                                                                    Dim parts As List(Of List(Of IPoint)) = PartsOf(g)
                                                                                                                    Dim all As List(Of IPoint) = parts.SelectMany(Function(x) x).ToList()
                                                                                                                    Dim l As Double = parts.Sum(Function(x) LengthOf(x)), a As IPoint = all(0), b As IPoint = all(all.Count - 1)
                                                                                                                    Dim n As Integer = parts.Sum(Function(x) x.Count - 1), d As Double = all.Max(Function(p) Dist(a, p))
                                                                                                                    Dim az As Double = (Math.Atan2(b.X - a.X, b.Y - a.Y) * 180 / Math.PI + 360) Mod 360
                                                                                                                    Dim values As New List(Of Object) From {Math.Round(l, iPrecision), all.Count, parts.Count, If(Dist(a, b) = 0, 0, Math.Round(l / Dist(a, b), iPrecision)), Math.Round(az, iPrecision)}
                                                                                                                    If bFractal Then values.Add(If(n < 2 OrElse d = 0 OrElse l = 0, 1, Math.Round(Math.Log(n) / (Math.Log(n) + Math.Log(d / l)), iPrecision)))
                                                                                                                    Return values.ToArray()
                                                                                                                End Function)
    End Function
    Public Function UpdateLineAttributes(ByVal pInFC As IFeatureClass, ByVal bFractal As Boolean, ByVal iPrecision As Integer) As Boolean
        Return PolylineDescription(pInFC, bFractal, iPrecision)
    End Function
    ''' <summary>A copy of pInFC at sOutFName with the polyline characteristics (see PolylineDescription), or Nothing.</summary>
    Public Function CreateLineAttributeClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bFractal As Boolean, ByVal iPrecision As Integer) As IFeatureClass
        Dim pOutFC As IFeatureClass = FieldHelper.ConvertToFeatureClass(pInFC, sOutFName)
        Return If(pOutFC IsNot Nothing AndAlso PolylineDescription(pOutFC, bFractal, iPrecision), pOutFC, Nothing)
    End Function
#End Region
End Module
End Namespace
