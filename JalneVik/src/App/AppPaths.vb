Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports JalneVik

Namespace App
''' <summary>
''' The builders behind the TIN tools. Each exports its input to a binary file the TIN engine reads
''' (PointExporter for points, line records for lines and polygon outlines; moved off the axes, see
''' EngineShift), runs the matching runTIN.ti* job and reads the job's output file into a new feature
''' class. Also the step-progress dialog the exporters and the engine open and close.
''' </summary>
Module AppPaths

    ''' <summary>
    ''' Evaluated once, on first use of the module: program folder plus a resource-supplied suffix.
    ''' </summary>
    Private m_DataPath As String = My.Application.Info.DirectoryPath & ResourceLoader.ane(66068)
    Private m_Loaded As Boolean = False

    ''' <summary>The point cap of the unregistered product, the same the point tools pass (20000).</summary>
    Private Const c_MaxPoints As Long = 20000

#Region "Progress dialog"
    ''' <summary>
    ''' Creates a step-progress dialog tied to a new cancel tracker: range 0..iMax, step iStep, the
    ''' title and message given, cancellable when bCancel. Returns True when it is shown.
    ''' </summary>
    Public Function ShowProgressDialog(ByRef pProgD As IProgressDialog2, ByRef pStepPr As IStepProgressor, ByRef pTrkC As ITrackCancel,
                                       ByVal iMax As Integer, ByVal iStep As Integer, ByVal sTitle As String, ByVal sMessage As String, ByVal bCancel As Boolean) As Boolean
        pTrkC = New ESRI.ArcGIS.Display.CancelTracker
        pStepPr = New ProgressDialogFactory().Create(pTrkC, 0)
        pProgD = CType(pStepPr, IProgressDialog2)
        pProgD.CancelEnabled = bCancel
        pProgD.Title = sTitle
        pProgD.Description = sMessage
        pProgD.Animation = esriProgressAnimationTypes.esriProgressSpiral
        pStepPr.MinRange = 0
        pStepPr.MaxRange = Math.Max(iMax, 1)
        pStepPr.StepValue = Math.Max(iStep, 1)
        pStepPr.Message = sMessage
        Return pProgD.ShowDialog()
    End Function
    Public Function InitProgressDialog(ByRef pProgD As IProgressDialog2, ByRef pStepPr As IStepProgressor, ByRef pTrkC As ITrackCancel, ByVal iMax As Integer, ByVal iStep As Integer, ByVal sTitle As String, ByVal sMessage As String, ByVal bCancel As Boolean) As Boolean
        Return ShowProgressDialog(pProgD, pStepPr, pTrkC, iMax, iStep, sTitle, sMessage, bCancel)
    End Function
    Public Function InitProgressor(ByRef pProgD As IProgressDialog2, ByRef pStepPr As IStepProgressor, ByRef pTrkC As ITrackCancel, ByVal iMax As Integer, ByVal iStep As Integer, ByVal sTitle As String, ByVal sMessage As String, ByVal bCancel As Boolean) As Boolean
        Return ShowProgressDialog(pProgD, pStepPr, pTrkC, iMax, iStep, sTitle, sMessage, bCancel)
    End Function

    ''' <summary>Hides the dialog and lets go of the three objects. True when there was a dialog.</summary>
    Public Function CloseProgressDialog(ByRef pProgD As IProgressDialog2, ByRef pStepPr As IStepProgressor, ByRef pTrkC As ITrackCancel) As Boolean
        Dim bWas As Boolean = pProgD IsNot Nothing
        If pStepPr IsNot Nothing Then pStepPr.Hide()
        If pProgD IsNot Nothing Then pProgD.HideDialog()
        pProgD = Nothing
        pStepPr = Nothing
        pTrkC = Nothing
        Return bWas
    End Function
    Public Function ShutProgressor(ByRef pProgD As IProgressDialog2, ByRef pStepPr As IStepProgressor, ByRef pTrkC As ITrackCancel) As Boolean
        Return CloseProgressDialog(pProgD, pStepPr, pTrkC)
    End Function
#End Region

#Region "Engine files"
    ''' <summary>
    ''' The move the engine's files are written with. The engine's line readers take a vertex whose x
    ''' or y is 0 for the (0, 0) pair that ends a part, and ReadShapeRecords a (0, 0) vertex, so on an
    ''' axis whose range (the extent of pFC, widened by dMargin where the engine's output reaches past
    ''' it) holds 0 the coordinates are written moved to start at 1, and the results are moved back: a
    ''' value written comes back as the input's own (each is kept by its moved value). New
    ''' EngineShift() moves nothing.
    ''' </summary>
    Friend Class EngineShift
        Private ReadOnly m_D As Double() = {0, 0}
        Private ReadOnly m_Back As Dictionary(Of Double, Double)() = {New Dictionary(Of Double, Double), New Dictionary(Of Double, Double)}
        Friend Sub New()
        End Sub
        Friend Sub New(ByVal pFC As IFeatureClass, Optional ByVal dMargin As Double = 0)
            Dim pEnv As IEnvelope = CType(pFC, IGeoDataset).Extent
            m_D = {If(pEnv.XMin - dMargin > 0 OrElse pEnv.XMax + dMargin < 0, 0, 1 - pEnv.XMin + dMargin), If(pEnv.YMin - dMargin > 0 OrElse pEnv.YMax + dMargin < 0, 0, 1 - pEnv.YMin + dMargin)}
        End Sub
        ''' <summary>The moved value of v on axis k (0 x, 1 y).</summary>
        Friend Function Out(ByVal v As Double, ByVal k As Integer) As Double
            If m_D(k) = 0 Then Return v
            Dim w As Double = v + m_D(k)
            m_Back(k)(w) = v
            Return w
        End Function
        ''' <summary>The engine's x, y moved back.</summary>
        Friend Function Back(ByVal x As Double, ByVal y As Double) As Double()
            Dim c As Double() = {x - m_D(0), y - m_D(1)}
            For k As Integer = 0 To 1
                Dim v As Double
                If m_Back(k).TryGetValue({x, y}(k), v) Then c(k) = v
            Next
            Return c
        End Function
    End Class

    ''' <summary>Moves the X, Y of each 20-byte record of PointExporter's file sFile (the header's two too) by sh.</summary>
    Private Sub MovePointRecords(ByVal sFile As String, ByVal sh As EngineShift)
        Dim b As Byte() = File.ReadAllBytes(sFile)
        For p As Integer = 0 To b.Length - 20 Step 20
            BitConverter.GetBytes(sh.Out(BitConverter.ToDouble(b, p), 0)).CopyTo(b, p)
            BitConverter.GetBytes(sh.Out(BitConverter.ToDouble(b, p + 8), 1)).CopyTo(b, p + 8)
        Next
        File.WriteAllBytes(sFile, b)
    End Sub

    ''' <summary>
    ''' Writes the parts of the lines (or polygon rings) of pFC, moved by sh, as the line records the
    ''' engine reads (ReadPointBlocks, ReadTopology): the 40-byte extent header, then per part an Int32
    ''' part number (from 1), an Int32 point count and X, Y (Double), Z (Single) per point, the last
    ''' point a (0, 0) separator with Z 2147483647. With bTopology
    ''' the records are segments for clsTopology.createTopology instead: no header, Int32 id, Int32
    ''' count, X, Y (Double) and an Int16 type 0 per point. Returns the number of parts written.
    ''' </summary>
    Friend Function WriteLineRecords(ByVal pFC As IFeatureClass, ByVal sFile As String, ByVal sh As EngineShift, Optional ByVal bTopology As Boolean = False) As Integer
        Dim n As Integer = 0
        Using bw As New BinaryWriter(File.Open(sFile, FileMode.Create))
            If Not bTopology Then
                Dim pEnv As IEnvelope = CType(pFC, IGeoDataset).Extent
                bw.Write(sh.Out(pEnv.XMin, 0)) : bw.Write(sh.Out(pEnv.YMin, 1)) : bw.Write(0.0F)
                bw.Write(sh.Out(pEnv.XMax, 0)) : bw.Write(sh.Out(pEnv.YMax, 1)) : bw.Write(0.0F)
            End If
            For Each pF As IFeature In FeatureClassBuilder2.Features(pFC)
                Dim pParts As IGeometryCollection = CType(pF.ShapeCopy, IGeometryCollection)
                For i As Integer = 0 To pParts.GeometryCount - 1
                    Dim pPts As IPointCollection = CType(pParts.Geometry(i), IPointCollection)
                    If pPts.PointCount < 2 Then Continue For
                    n += 1
                    bw.Write(n)
                    bw.Write(pPts.PointCount + If(bTopology, 0, 1))
                    For k As Integer = 0 To pPts.PointCount - 1
                        Dim pt As IPoint = pPts.Point(k)
                        bw.Write(sh.Out(pt.X, 0)) : bw.Write(sh.Out(pt.Y, 1))
                        If bTopology Then bw.Write(CShort(0)) Else bw.Write(If(Double.IsNaN(pt.Z), 0.0F, CSng(pt.Z)))
                    Next
                    If Not bTopology Then bw.Write(0.0) : bw.Write(0.0) : bw.Write(CSng(2147483647))
                Next
            Next
        End Using
        Return n
    End Function

    ''' <summary>
    ''' Reads the shape records the engine's exports write: an Int32 count N, then N X, Y pairs (Double)
    ''' where a (0, 0) pair ends a part. bIdHeader skips the Int32 that ExportMesh writes first.
    ''' Returns each record as its parts, a part as its X, Y pairs moved back by sh.
    ''' </summary>
    Friend Function ReadShapeRecords(ByVal sFile As String, ByVal sh As EngineShift, Optional ByVal bIdHeader As Boolean = False) As List(Of List(Of List(Of Double())))
        Dim recs As New List(Of List(Of List(Of Double())))
        Using br As New BinaryReader(File.OpenRead(sFile))
            If bIdHeader AndAlso br.BaseStream.Length >= 4 Then br.ReadInt32()
            Do While br.BaseStream.Position + 4 <= br.BaseStream.Length
                Dim n As Integer = br.ReadInt32()
                Dim parts As New List(Of List(Of Double()))
                Dim part As New List(Of Double())
                For k As Integer = 1 To n
                    Dim x As Double = br.ReadDouble(), y As Double = br.ReadDouble()
                    If x = 0 AndAlso y = 0 Then
                        If part.Count > 0 Then parts.Add(part)
                        part = New List(Of Double())
                    Else
                        part.Add(sh.Back(x, y))
                    End If
                Next
                If part.Count > 0 Then parts.Add(part)
                recs.Add(parts)
            Loop
        End Using
        Return recs
    End Function

    ''' <summary>
    ''' Reads clsTopology.createPolygons' file: an Int32 polygon count, then per polygon an Int32
    ''' point count and X, Y (Double), type (Int16) per point, where a (0, 0, -1) point ends a ring;
    ''' the X, Y moved back by sh.
    ''' </summary>
    Friend Function ReadTopologyPolygons(ByVal sFile As String, ByVal sh As EngineShift) As List(Of List(Of List(Of Double())))
        Dim recs As New List(Of List(Of List(Of Double())))
        Using br As New BinaryReader(File.OpenRead(sFile))
            Dim nPolys As Integer = br.ReadInt32()
            For i As Integer = 1 To nPolys
                Dim n As Integer = br.ReadInt32()
                Dim parts As New List(Of List(Of Double()))
                Dim part As New List(Of Double())
                For k As Integer = 1 To n
                    Dim x As Double = br.ReadDouble(), y As Double = br.ReadDouble(), t As Short = br.ReadInt16()
                    If t = -1 Then
                        If part.Count > 0 Then parts.Add(part)
                        part = New List(Of Double())
                    Else
                        part.Add(sh.Back(x, y))
                    End If
                Next
                recs.Add(parts)
            Next
        End Using
        Return recs
    End Function

    ''' <summary>A polygon of the first part less the parts after it (the engine writes the outer ring first).</summary>
    Friend Function PolygonOfParts(ByVal parts As List(Of List(Of Double())), ByVal pSR As ISpatialReference) As IPolygon
        Dim pPolygon As IPolygon = Nothing
        For Each part As List(Of Double()) In parts
            If part.Count < 3 Then Continue For
            Dim pRing As IPolygon = FeatureClassBuilder2.PolygonFrom(part, pSR)
            CType(pRing, ITopologicalOperator).Simplify()
            If pPolygon Is Nothing Then
                pPolygon = pRing
            Else
                pPolygon = CType(CType(pPolygon, ITopologicalOperator).Difference(pRing), IPolygon)
            End If
        Next
        If pPolygon Is Nothing OrElse pPolygon.IsEmpty Then Return Nothing
        pPolygon.SpatialReference = pSR
        Return pPolygon
    End Function

    ''' <summary>A polyline with one path a part.</summary>
    Friend Function PolylineOfParts(ByVal parts As List(Of List(Of Double())), ByVal pSR As ISpatialReference) As IPolyline
        Dim pLine As IPolyline = New Polyline
        For Each part As List(Of Double()) In parts
            If part.Count < 2 Then Continue For
            Dim pPart As IPolyline = FeatureClassBuilder2.PolylineFrom(part.Select(Function(c) FeatureClassBuilder2.NewPoint(c(0), c(1))))
            CType(pLine, IGeometryCollection).AddGeometry(CType(pPart, IGeometryCollection).Geometry(0))
        Next
        If pLine.IsEmpty Then Return Nothing
        pLine.SpatialReference = pSR
        Return pLine
    End Function

    ''' <summary>"ID" (of the type of pFC's ID field, else "I") and the attribute fields of pFC (when given) in WriteShapes' notation.</summary>
    Private Function FieldList(ByVal pFC As IFeatureClass) As String
        Dim s As String = "ID:I"
        If pFC Is Nothing Then Return s
        Dim iId As Integer = IdIndex(pFC)
        If iId >= 0 Then s = ""
        For Each i As Integer In If(iId >= 0, {iId}, New Integer() {}).Concat(AttributeIndexes(pFC))
            Dim pField As IField = pFC.Fields.Field(i)
            Dim sName As String = If(i = iId, "ID", pField.Name)
            Select Case pField.Type
                Case esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeSingle : s &= "," & sName & ":D"
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger : s &= "," & sName & ":I"
                Case Else : s &= "," & sName & ":S"
            End Select
        Next
        Return s
    End Function

    Private Function AttributeIndexes(ByVal pFC As IFeatureClass) As List(Of Integer)
        Dim idx As New List(Of Integer)
        For i As Integer = 0 To pFC.Fields.FieldCount - 1
            Dim pField As IField = pFC.Fields.Field(i)
            If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            If String.Equals(pField.Name, "ID", StringComparison.OrdinalIgnoreCase) Then Continue For
            idx.Add(i)
        Next
        Return idx
    End Function

    ''' <summary>The index of pFC's attribute field named ID, or -1.</summary>
    Private Function IdIndex(ByVal pFC As IFeatureClass) As Integer
        For i As Integer = 0 To pFC.Fields.FieldCount - 1
            Dim pField As IField = pFC.Fields.Field(i)
            If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            If String.Equals(pField.Name, "ID", StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>A WriteShapes row: the shape, the ID of pF (when pFC has an ID field, else id), then the attributes of pF (or empty ones).</summary>
    Private Function RowOf(ByVal pShape As IGeometry, ByVal id As Integer, ByVal pFC As IFeatureClass, ByVal pF As IFeature) As Object()
        Dim row As New List(Of Object) From {pShape, id}
        If pFC IsNot Nothing Then
            Dim iId As Integer = IdIndex(pFC)
            If pF IsNot Nothing AndAlso iId >= 0 Then row(1) = pF.Value(iId)
            For Each i As Integer In AttributeIndexes(pFC)
                row.Add(If(pF Is Nothing, Nothing, pF.Value(i)))
            Next
        End If
        Return row.ToArray()
    End Function

    ''' <summary>The first feature of pFC whose shape lies in pPolygon, or Nothing.</summary>
    Private Function FeatureWithin(ByVal pFC As IFeatureClass, ByVal pPolygon As IPolygon) As IFeature
        If pFC Is Nothing Then Return Nothing
        For Each pF As IFeature In GeometryHelper.FeatureList(pFC, pPolygon.SpatialReference)
            If CType(pPolygon, IRelationalOperator).Contains(pF.Shape) Then Return pF
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs one engine job: exports pInFC to a temporary file, moved by sh (points with PointExporter,
    ''' Z from sZField; otherwise line records, as topology segments when bTopology), runs fJob(input,
    ''' output) and returns its code. A failed export, a job code of 1000000 and above, or a run
    ''' that gives nothing (code 0: no region written; or an empty output file) leaves sMsg set to the
    ''' code and returns Nothing; otherwise the output file's name.
    ''' </summary>
    Private Function RunJob(ByVal pInFC As IFeatureClass, ByVal sh As EngineShift, ByVal fJob As Func(Of String, String, Integer), ByRef sMsg As String,
                            Optional ByVal bPoints As Boolean = False, Optional ByVal sZField As String = Nothing, Optional ByVal bTopology As Boolean = False) As String
        Dim sIn As String = Path.GetTempFileName()
        Dim sOut As String = Path.GetTempFileName()
        Try
            Dim n As Integer
            If bPoints Then
                n = PointExporter.ETM_WritePointCoords(pInFC, sIn, If(sZField, ResourceLoader.GetString(65553)), Nothing, 0, c_MaxPoints, pInFC.AliasName, sMsg)
            Else
                n = WriteLineRecords(pInFC, sIn, sh, bTopology)
            End If
            If n <= 0 Then Return Nothing
            If bPoints Then MovePointRecords(sIn, sh)
            Dim nRet As Integer = fJob(sIn, sOut)
            If nRet >= 1000000 OrElse nRet = 0 OrElse New FileInfo(sOut).Length = 0 Then
                sMsg = nRet.ToString()
                File.Delete(sOut)
                Return Nothing
            End If
            Return sOut
        Finally
            File.Delete(sIn)
        End Try
    End Function

    ''' <summary>Writes the polygons (or polylines) of the records into a new class sOutFName; the records' file is deleted.</summary>
    Private Function WriteRecords(ByVal sFile As String, ByVal recs As List(Of List(Of List(Of Double()))), ByVal sOutFName As String,
                                  ByVal pSR As ISpatialReference, ByVal bLines As Boolean, Optional ByVal dMinHole As Double = 0) As IFeatureClass
        File.Delete(sFile)
        Dim rows As New List(Of Object())
        For Each parts As List(Of List(Of Double())) In recs
            Dim pShape As IGeometry
            If bLines Then
                pShape = PolylineOfParts(parts, pSR)
            Else
                pShape = PolygonOfParts(parts.Where(Function(p, k) k = 0 OrElse Math.Abs(CType(FeatureClassBuilder2.PolygonFrom(p, pSR), IArea).Area) >= dMinHole).ToList(), pSR)
            End If
            If pShape IsNot Nothing Then rows.Add(RowOf(pShape, rows.Count + 1, Nothing, Nothing))
        Next
        Return FeatureClassBuilder2.WriteShapes(sOutFName, If(bLines, esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon), pSR, "ID:I", rows)
    End Function

    ''' <summary>
    ''' Runs fJob(input, output, XY tolerance of pInFC) as RunJob does and writes the shape records of its
    ''' output (ReadShapeRecords with bIdHeader, smoothed with bSmooth) as polygons or, with bLines,
    ''' polylines (WriteRecords). An error sets sMsg and gives Nothing.
    ''' </summary>
    Private Function ShapesOfJob(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal fJob As Func(Of String, String, Double, Integer), ByRef sMsg As String,
                                 Optional ByVal bPoints As Boolean = False, Optional ByVal bIdHeader As Boolean = False, Optional ByVal dMinHole As Double = 0,
                                 Optional ByVal bLines As Boolean = False, Optional ByVal bSmooth As Boolean = False) As IFeatureClass
        Try
            Dim dFuzzy As Double = NativeMethods.XYTolerance(pInFC)
            Dim sh As New EngineShift(pInFC)
            Dim sOut As String = RunJob(pInFC, sh, Function(i, o) fJob(i, o, dFuzzy), sMsg, bPoints)
            If sOut Is Nothing Then Return Nothing
            Dim recs = ReadShapeRecords(sOut, sh, bIdHeader)
            If bSmooth Then SmoothRecords(recs)
            Return WriteRecords(sOut, recs, sOutFName, SpatialRef(pInFC), bLines, dMinHole)
        Catch ex As Exception
            sMsg = ex.Message
            Return Nothing
        End Try
    End Function

    Private Function SpatialRef(ByVal pFC As IFeatureClass) As ISpatialReference
        Return CType(pFC, IGeoDataset).SpatialReference
    End Function
#End Region

#Region "Polygons from lines"
    ''' <summary>
    ''' Builds the polygons the lines of pInFC enclose. With bCleanPolylines the lines are put into a
    ''' triangulation as constraints (tiBuildPolygonsN with dFuzzy), so crossing and overlapping lines
    ''' are handled; otherwise they are taken as clean (noded) and their topology is built
    ''' (tiBuildPolygonsP). A polygon takes the attributes of the first point of pLabelFC it holds.
    ''' </summary>
    Public Function BuildPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bCleanPolylines As Boolean,
                                  ByVal dFuzzy As Double, ByVal pLabelFC As IFeatureClass, ByRef sMsg As String) As IFeatureClass
        Try
            Dim sOut As String
            Dim sh As New EngineShift(pInFC)
            If bCleanPolylines Then
                sOut = RunJob(pInFC, sh, Function(i, o) runTIN.tiBuildPolygonsN(i, o, dFuzzy, False, 0), sMsg)
            Else
                sOut = RunJob(pInFC, sh, Function(i, o) runTIN.tiBuildPolygonsP(i, o, False, 0), sMsg, bTopology:=True)
            End If
            If sOut Is Nothing Then Return Nothing
            Dim recs = If(bCleanPolylines, ReadShapeRecords(sOut, sh), ReadTopologyPolygons(sOut, sh))
            File.Delete(sOut)
            Dim pSR As ISpatialReference = SpatialRef(pInFC)
            Dim rows As New List(Of Object())
            For Each parts As List(Of List(Of Double())) In recs
                Dim pPolygon As IPolygon = PolygonOfParts(parts, pSR)
                If pPolygon Is Nothing Then Continue For
                rows.Add(RowOf(pPolygon, rows.Count + 1, pLabelFC, FeatureWithin(pLabelFC, pPolygon)))
            Next
            Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolygon, pSR, FieldList(pLabelFC), rows)
        Catch ex As Exception
            sMsg = ex.Message
            Return Nothing
        End Try
    End Function
    Public Function CreatePolygonFromLine(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bCleanPolylines As Boolean, ByVal dFuzzy As Double, ByVal pLabelFC As IFeatureClass, ByRef sMsg As String) As IFeatureClass
        Return BuildPolygons(pInFC, sOutFName, bCleanPolylines, dFuzzy, pLabelFC, sMsg)
    End Function
    Public Function CreatePolygonFeatureClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bCleanPolylines As Boolean, ByVal dFuzzy As Double, ByVal pLabelFC As IFeatureClass, ByRef sMsg As String) As IFeatureClass
        Return BuildPolygons(pInFC, sOutFName, bCleanPolylines, dFuzzy, pLabelFC, sMsg)
    End Function
#End Region

#Region "Thiessen polygons"
    ''' <summary>
    ''' Builds the Thiessen (Voronoi) cell of every point of pInFC (tiCreateThiessen), clipped to the
    ''' points' extent enlarged by dBuffer. With bAttach a cell takes the attributes of its point.
    ''' </summary>
    Public Function BuildThiessen(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dBuffer As Double, ByVal bAttach As Boolean, ByRef sMsg As String) As IFeatureClass
        Try
            Dim dFuzzy As Double = NativeMethods.XYTolerance(pInFC)
            Dim sh As New EngineShift(pInFC, Math.Abs(dBuffer))
            Dim sOut As String = RunJob(pInFC, sh, Function(i, o) runTIN.tiCreateThiessen(i, o, dFuzzy, dBuffer, False, 0), sMsg, bPoints:=True)
            If sOut Is Nothing Then Return Nothing
            Dim recs = ReadShapeRecords(sOut, sh)
            File.Delete(sOut)
            Dim pSR As ISpatialReference = SpatialRef(pInFC)
            Dim pAttrFC As IFeatureClass = If(bAttach, pInFC, Nothing)
            Dim byXY As New Dictionary(Of String, IFeature)
            If bAttach Then
                For Each pF As IFeature In FeatureClassBuilder2.Features(pInFC)
                    Dim pt As IPoint = CType(pF.Shape, IPoint)
                    byXY(pt.X & "," & pt.Y) = pF
                Next
            End If
            Dim rows As New List(Of Object())
            For Each parts As List(Of List(Of Double())) In recs
                If parts.Count = 0 OrElse parts(0).Count < 4 Then Continue For
                ' The first pair of a cell record is its point; the cell's corners follow.
                Dim gen As Double() = parts(0)(0)
                Dim pPolygon As IPolygon = PolygonOfParts(New List(Of List(Of Double())) From {parts(0).Skip(1).ToList()}, pSR)
                If pPolygon Is Nothing Then Continue For
                Dim pF As IFeature = Nothing
                If bAttach Then byXY.TryGetValue(gen(0) & "," & gen(1), pF)
                rows.Add(RowOf(pPolygon, rows.Count + 1, pAttrFC, pF))
            Next
            Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolygon, pSR, FieldList(pAttrFC), rows)
        Catch ex As Exception
            sMsg = ex.Message
            Return Nothing
        End Try
    End Function
    Public Function BuildTheissenPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dBuffer As Double, ByVal bAttach As Boolean, ByRef sMsg As String) As IFeatureClass
        Return BuildThiessen(pInFC, sOutFName, dBuffer, bAttach, sMsg)
    End Function
    Public Function Thiessenpolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dBuffer As Double, ByVal bAttach As Boolean, ByRef sMsg As String) As IFeatureClass
        Return BuildThiessen(pInFC, sOutFName, dBuffer, bAttach, sMsg)
    End Function
#End Region

#Region "Polygon Z TIN"
    ''' <summary>
    ''' Reads the triangles of a PolygonZ TIN file (Tin.WriteFile: 40-byte header, then per triangle
    ''' three X, Y (Double), Z (Single), moved back by sh) into 3D polygons with their SLOPE and ASPECT
    ''' (degrees) and the HILLSHADE (0-255) under a light from dAzimuth, dAltitude.
    ''' </summary>
    Private Function WriteTriangles(ByVal sFile As String, ByVal sOutFName As String, ByVal pSR As ISpatialReference, ByVal dAzimuth As Double, ByVal dAltitude As Double, ByVal sh As EngineShift) As IFeatureClass
        Dim rows As New List(Of Object())
        Using br As New BinaryReader(File.OpenRead(sFile))
            br.BaseStream.Position = 40
            Do While br.BaseStream.Position + 60 <= br.BaseStream.Length
                Dim p(2) As IPoint
                For k As Integer = 0 To 2
                    Dim c As Double() = sh.Back(br.ReadDouble(), br.ReadDouble())
                    p(k) = FeatureClassBuilder2.NewPoint(c(0), c(1), br.ReadSingle())
                Next
                Dim pPolygon As IPolygon = New Polygon
                CType(pPolygon, IZAware).ZAware = True
                For k As Integer = 0 To 3
                    CType(pPolygon, IPointCollection).AddPoint(p(k Mod 3))
                Next
                ' The triangle's normal gives its slope and the downhill direction (aspect).
                Dim ux As Double = p(1).X - p(0).X, uy As Double = p(1).Y - p(0).Y, uz As Double = p(1).Z - p(0).Z
                Dim vx As Double = p(2).X - p(0).X, vy As Double = p(2).Y - p(0).Y, vz As Double = p(2).Z - p(0).Z
                Dim nx As Double = uy * vz - uz * vy, ny As Double = uz * vx - ux * vz, nz As Double = ux * vy - uy * vx
                If nz < 0 Then nx = -nx : ny = -ny : nz = -nz
                Dim slope As Double = Math.Atan2(Math.Sqrt(nx * nx + ny * ny), nz)
                Dim aspect As Double = (Math.Atan2(nx, ny) * 180 / Math.PI + 360) Mod 360
                Dim zen As Double = (90 - dAltitude) * Math.PI / 180
                Dim shade As Double = Math.Cos(zen) * Math.Cos(slope) + Math.Sin(zen) * Math.Sin(slope) * Math.Cos((dAzimuth - aspect) * Math.PI / 180)
                rows.Add(New Object() {pPolygon, rows.Count + 1, slope * 180 / Math.PI, aspect, CInt(Math.Max(0, 255 * shade))})
            Loop
        End Using
        File.Delete(sFile)
        Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolygon, pSR, "ID:I,SLOPE:D,ASPECT:D,HILLSHADE:I", rows, True)
    End Function

    ''' <summary>
    ''' Triangulates the points or vertices of pInFC with Z from sElevationField (a field, or the
    ''' resource names of the shape's own Z or zero; tiCreatePolygonZTin) and writes the triangles
    ''' as 3D polygons (WriteTriangles).
    ''' </summary>
    Public Function BuildPolygonZTIN(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sElevationField As String,
                                     ByVal dLightAzimuth As Double, ByVal dLightAltitude As Double, ByRef sErrMsg As String) As IFeatureClass
        Try
            Dim dFuzzy As Double = NativeMethods.XYTolerance(pInFC)
            Dim sh As New EngineShift(pInFC)
            Dim sOut As String = RunJob(pInFC, sh, Function(i, o) runTIN.tiCreatePolygonZTin(i, o, dFuzzy, False, 0), sErrMsg, bPoints:=True, sZField:=sElevationField)
            If sOut Is Nothing Then Return Nothing
            Return WriteTriangles(sOut, sOutFName, SpatialRef(pInFC), dLightAzimuth, dLightAltitude, sh)
        Catch ex As Exception
            sErrMsg = ex.Message
            Return Nothing
        End Try
    End Function
    Public Function BuildPolyTIN_Tool_Execute_GP_Version(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sElevationField As String, ByVal dLightAzimuth As Double, ByVal dLightAltitude As Double, ByRef sErrMsg As String) As IFeatureClass
        Return BuildPolygonZTIN(pInFC, sOutFName, sElevationField, dLightAzimuth, dLightAltitude, sErrMsg)
    End Function
    ''' <summary>BuildPolygonZTIN with the tool's argument order: Z source, light azimuth, light altitude.</summary>
    Public Function MakeTinPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sElevationField As String, ByVal dLightAzimuth As Double, ByVal dLightAltitude As Double, ByRef sErrMsg As String) As IFeatureClass
        Return BuildPolygonZTIN(pInFC, sOutFName, sElevationField, dLightAzimuth, dLightAltitude, sErrMsg)
    End Function

    ''' <summary>Converts the host TIN sTinName into 3D triangle polygons (tiESRITin2PolygonZTin, WriteTriangles).</summary>
    Public Function GMTinToPolygonZ(ByVal sTinName As String, ByVal pSR As ISpatialReference, ByVal sOutFName As String,
                                    ByVal dLightAzimuth As Double, ByVal dLightAltitude As Double, ByRef sErrMsg As String) As IFeatureClass
        Try
            Dim sOut As String = Path.GetTempFileName()
            Dim nRet As Integer = runTIN.tiESRITin2PolygonZTin(sTinName, sOut, False, 0)
            If nRet >= 1000000 Then
                sErrMsg = nRet.ToString()
                File.Delete(sOut)
                Return Nothing
            End If
            Return WriteTriangles(sOut, sOutFName, pSR, dLightAzimuth, dLightAltitude, New EngineShift())
        Catch ex As Exception
            sErrMsg = ex.Message
            Return Nothing
        End Try
    End Function
    Public Function CreateTinToPoly3D(ByVal sTinName As String, ByVal pSR As ISpatialReference, ByVal sOutFName As String, ByVal dLightAzimuth As Double, ByVal dLightAltitude As Double, ByRef sErrMsg As String) As IFeatureClass
        Return GMTinToPolygonZ(sTinName, pSR, sOutFName, dLightAzimuth, dLightAltitude, sErrMsg)
    End Function
#End Region

#Region "Hulls and clusters"
    ''' <summary>The concave hull of the points of pInFC: the convex hull with outline edges longer than dDist cut in (tiCreateConcaveHull).</summary>
    Public Function CreateConcaveHull(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDist As Double, ByRef sMsg As String) As IFeatureClass
        Return ShapesOfJob(pInFC, sOutFName, Function(i, o, f) runTIN.tiCreateConcaveHull(i, o, f, dDist, False, 0), sMsg, bPoints:=True)
    End Function

    ''' <summary>
    ''' The polygons around the clusters of points of pInFC closer than dDist (tiCreateClusterPolygons);
    ''' bRemoveHoles keeps the outer rings only.
    ''' </summary>
    Public Function CreateClusterPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDist As Double, ByVal bRemoveHoles As Boolean, ByRef sMsg As String) As IFeatureClass
        Return ShapesOfJob(pInFC, sOutFName, Function(i, o, f) runTIN.tiCreateClusterPolygons(i, o, f, dDist, bRemoveHoles, False, 0), sMsg, bPoints:=True)
    End Function
    Public Function fClusterPol(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dDist As Double, ByVal bRemoveHoles As Boolean, ByRef sMsg As String) As IFeatureClass
        Return CreateClusterPolygons(pInFC, sOutFName, dDist, bRemoveHoles, sMsg)
    End Function
#End Region

#Region "Centerlines"
    ''' <summary>
    ''' The centerlines of the polygons of pInFC for widths dMin to dMax (tiCreateCenterlines); sType
    ''' is one of the two centerline types (resources 58136, 58149). bSmooth smooths the lines.
    ''' </summary>
    Public Function CreateCenterlines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dMin As Double, ByVal dMax As Double,
                                      ByVal sType As String, ByVal bSmooth As Boolean, ByRef sMsg As String) As IFeatureClass
        ' Each outline gets a vertex at least every area / perimeter (half the width of a strip), so
        ' the triangles span the polygon across rather than from corner to corner.
        Dim sDense As String = Path.Combine(Path.GetTempPath(), "cl" & Guid.NewGuid().ToString("N") & ".shp")
        Try
            Dim pDenseFC As IFeatureClass = DenseCopy(pInFC, sDense, Function(g) Math.Abs(CType(g, IArea).Area) / CType(g, ICurve).Length)
            Return ShapesOfJob(pDenseFC, sOutFName, Function(i, o, f) runTIN.tiCreateCenterlines(i, o, f, dMin, dMax, sType, False, 0), sMsg, bLines:=True, bSmooth:=bSmooth)
        Finally
            DeleteShapefile(sDense)
        End Try
    End Function
    ''' <summary>A copy of the polygons of pInFC at sDense (ID from 1), each outline given a vertex at least every fStep(shape), when that is above 0.</summary>
    Private Function DenseCopy(ByVal pInFC As IFeatureClass, ByVal sDense As String, ByVal fStep As Func(Of IGeometry, Double)) As IFeatureClass
        Return FeatureClassBuilder2.WriteShapes(sDense, esriGeometryType.esriGeometryPolygon, SpatialRef(pInFC), "ID:I", FeatureClassBuilder2.Features(pInFC).Select(Function(f, k)
                                                                                                                                                                    Dim g As IGeometry = f.ShapeCopy
                                                                                                                                                                    Dim dStep As Double = fStep(g)
                                                                                                                                                                    If dStep > 0 Then CType(g, IPolycurve).Densify(dStep, 0)
                                                                                                                                                                    Return New Object() {g, k + 1}
                                                                                                                                                                End Function).ToList())
    End Function
    ''' <summary>Deletes the files of the shapefile sShp.</summary>
    Private Sub DeleteShapefile(ByVal sShp As String)
        For Each sFile As String In Directory.GetFiles(Path.GetDirectoryName(sShp), Path.GetFileNameWithoutExtension(sShp) & ".*")
            File.Delete(sFile)
        Next
    End Sub
    ''' <summary>Moves each inner vertex of the records to the mean of itself and its two neighbours.</summary>
    Private Sub SmoothRecords(ByVal recs As List(Of List(Of List(Of Double()))))
        For Each parts In recs
            For p As Integer = 0 To parts.Count - 1
                Dim q As List(Of Double()) = parts(p)
                parts(p) = q.Select(Function(c, k) If(k = 0 OrElse k = q.Count - 1, c, New Double() {(q(k - 1)(0) + c(0) + q(k + 1)(0)) / 3, (q(k - 1)(1) + c(1) + q(k + 1)(1)) / 3})).ToList()
            Next
        Next
    End Sub
    Public Function DoCenterline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dMin As Double, ByVal dMax As Double, ByVal sType As String, ByVal bSmooth As Boolean, ByRef sMsg As String) As IFeatureClass
        Return CreateCenterlines(pInFC, sOutFName, dMin, dMax, sType, bSmooth, sMsg)
    End Function
    ''' <summary>
    ''' The tool's centerlines: widths from the XY tolerance dXYTol up to any width, of the type named
    ''' by sAngleDirection; dMaxAngle and bAddAngleLayers are not used by the engine.
    ''' </summary>
    Public Function ETCreateCenterlines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dMaxAngle As Double, ByVal dXYTol As Double,
                                        ByVal sAngleDirection As String, ByVal bAddAngleLayers As Boolean, ByRef sMsg As String) As IFeatureClass
        Dim pEnv As IEnvelope = CType(pInFC, IGeoDataset).Extent
        Return CreateCenterlines(pInFC, sOutFName, dXYTol, pEnv.Width + pEnv.Height, sAngleDirection, False, sMsg)
    End Function
#End Region

#Region "Aggregate and clean gaps"
    ''' <summary>
    ''' Joins the polygons of pInFC that lie closer than dAggTol (tiAggregatePolygons, whose triangles
    ''' with sides shorter than dAggTol join their polygons): the outlines are given a vertex at least
    ''' every dAggTol / 2 first, so the triangles between near polygons span the gap. Holes smaller
    ''' than dAreaTol are filled, the added vertices dropped again (generalized by the XY tolerance), and
    ''' each polygon takes the attributes of the first input polygon it holds.
    ''' </summary>
    Public Function PolyAggregate(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dAggTol As Double, ByVal dAreaTol As Double, ByRef sMsg As String) As IFeatureClass
        Dim sDense As String = Path.Combine(Path.GetTempPath(), "agg" & Guid.NewGuid().ToString("N") & ".shp")
        Try
            Dim pSR As ISpatialReference = SpatialRef(pInFC)
            Dim pDenseFC As IFeatureClass = DenseCopy(pInFC, sDense, Function(g) dAggTol / 2)
            Dim dFuzzy As Double = NativeMethods.XYTolerance(pInFC)
            Dim sh As New EngineShift(pDenseFC)
            Dim sOut As String = RunJob(pDenseFC, sh, Function(i, o) runTIN.tiAggregatePolygons(i, o, dFuzzy, dAggTol, False, 0), sMsg)
            If sOut Is Nothing Then Return Nothing
            Dim recs = ReadShapeRecords(sOut, sh)
            File.Delete(sOut)
            Dim rows As New List(Of Object())
            For Each parts As List(Of List(Of Double())) In recs
                Dim pPolygon As IPolygon = PolygonOfParts(parts.Where(Function(p, k) k = 0 OrElse Math.Abs(CType(FeatureClassBuilder2.PolygonFrom(p, pSR), IArea).Area) >= dAreaTol).ToList(), pSR)
                If pPolygon Is Nothing Then Continue For
                CType(pPolygon, IPolycurve).Generalize(dFuzzy)
                rows.Add(RowOf(pPolygon, rows.Count + 1, pInFC, FeatureWithin(pInFC, pPolygon)))
            Next
            Return FeatureClassBuilder2.WriteShapes(sOutFName, esriGeometryType.esriGeometryPolygon, pSR, FieldList(pInFC), rows)
        Catch ex As Exception
            sMsg = ex.Message
            Return Nothing
        Finally
            DeleteShapefile(sDense)
        End Try
    End Function
    Public Function AggregatePolygon(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dAggTol As Double, ByVal dAreaTol As Double, ByRef sMsg As String) As IFeatureClass
        Return PolyAggregate(pInFC, sOutFName, dAggTol, dAreaTol, sMsg)
    End Function
    Public Function CreateOverlappingRegionsOrSplitAreas(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dAggTol As Double, ByVal dAreaTol As Double, ByRef sMsg As String) As IFeatureClass
        Return PolyAggregate(pInFC, sOutFName, dAggTol, dAreaTol, sMsg)
    End Function

    ''' <summary>
    ''' Clean gaps: the gaps the polygons of pInFC enclose (tiCleanPolygonGaps at the XY tolerance,
    ''' ExportMesh's regions) that close at the fuzzy tolerance dFuzzy (none of a gap is dFuzzy wide)
    ''' are each merged into the polygon they share the longest border with (PolygonGeneralizer.Absorb).
    ''' </summary>
    Public Function RemSlivers(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, ByRef sMsg As String) As IFeatureClass
        Try
            Dim dXYTol As Double = NativeMethods.XYTolerance(pInFC)
            Dim sh As New EngineShift(pInFC)
            Dim sOut As String = RunJob(pInFC, sh, Function(i, o) runTIN.tiCleanPolygonGaps(i, o, dXYTol, False, 0), sMsg)
            ' No region (sMsg "0"): the polygons enclose no gap, and stay as they are.
            If sOut Is Nothing AndAlso sMsg <> "0" Then Return Nothing
            Dim recs = If(sOut Is Nothing, New List(Of List(Of List(Of Double()))), ReadShapeRecords(sOut, sh, True))
            If sOut IsNot Nothing Then File.Delete(sOut)
            Dim gaps As List(Of IGeometry) = recs.Select(Function(parts) CType(PolygonOfParts(parts, SpatialRef(pInFC)), IGeometry)).Where(Function(g) g IsNot Nothing AndAlso CType(g, ITopologicalOperator).Buffer(-dFuzzy / 2).IsEmpty).ToList()
            Return PolygonGeneralizer.Absorb(pInFC, sOutFName, Function(f) False, gaps, "LONGEST")
        Catch ex As Exception
            sMsg = ex.Message
            Return Nothing
        End Try
    End Function
    Public Function getCleanGapsfClass(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, ByRef sMsg As String) As IFeatureClass
        Return RemSlivers(pInFC, sOutFName, dFuzzy, sMsg)
    End Function
    Public Function MethodNotDoChangeSet(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, ByRef sMsg As String) As IFeatureClass
        Return RemSlivers(pInFC, sOutFName, dFuzzy, sMsg)
    End Function
#End Region

End Module
End Namespace
