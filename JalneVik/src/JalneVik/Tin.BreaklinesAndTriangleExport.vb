' Reads breaklines from a binary stream of point records into the triangulation, marks their
' half-edges with an edge type, and can write the finished triangles to a binary file.
' ReadTopology inserts each record's points with InsertVertex and joins consecutive points with
' WalkBoundary. It then drops back-and-forth edge pairs, splits what remains into chains keyed by
' their last half-edge, and types the chain edges or their twins by ring orientation and the
' requested side. Both methods share _vList, where a half-edge's TargetVertex is a 1-based
' position, and the Z range that ReadTopology widens and WriteFile writes in its header.
Imports System.IO

Namespace JalneVik
Partial Public Class Tin

    ''' <summary>
    ''' Returns the negated _vList count on success. It returns 1000001 on cancel, 1000098 when
    ''' InsertVertex yields Nothing, 1000099 on any exception, and a negative WalkBoundary result
    ''' unchanged, so a negative value does not by itself mean success. The caller must position
    ''' fileReader after a 40-byte header and pass the stream length as totalBytes.
    ''' </summary>
    Private Function ReadTopology(ByRef fileReader As BinaryReader, ByVal totalBytes As Long, _
                                  ByVal epsilon As Double, ByVal edgeSide As String, ByVal breakType As String, _
                                  ByRef pProgDial As frmRun) As Integer
        Dim idEdgeType, progressMax, percentStep, percentShown As Integer
        Dim myPointActive As Boolean
        Dim ver As Integer
        Dim nVert As Integer
        Dim nVerticesRead As Integer

        Dim bytesLeidos As Long
        Dim pointFirst, pointI, pointLast, pointStart As clsVertex
        pointFirst = Nothing
        pointI = Nothing
        pointStart = Nothing
        pointLast = Nothing
        Dim pointNow As clsVertex = Nothing
        Dim pPrevPoint, pPoint As clsVertex

        Dim edge As clsHEdge
        Dim lista_temp As List(Of clsVertex) = Nothing
        ' The byte count starts at 40 so that progress and the end-of-stream test count the header
        ' the caller has already consumed.
        bytesLeidos = 40
        myPointActive = False

        Dim aVertexx, dVertexy As Double
        Dim aVertexz As Single
        Dim ijk As Integer
        Dim percentDone As Integer

        Dim myPoint As clsPoint
        Dim myPointList As List(Of clsPoint)

        Dim y As Integer
        Dim existsOneVertex As Boolean

        Dim conjuntos, conjuntos2 As Collection
        Dim myHe, myHe2, eachHE, eachHE2, lastHE, actualHE, removeoutHe As clsHEdge
        Dim lista_temp2 As List(Of clsVertex)
        Dim dic As Dictionary(Of clsHEdge, List(Of clsHEdge))
        Dim myConj, myList, myList2, listOutHE, lista, cHe As List(Of clsHEdge)
        Dim dic2 As Dictionary(Of clsHEdge, List(Of clsVertex))
        Dim cVert As List(Of clsVertex)
        Dim ixn As Integer
        Dim addelem As Integer
        Dim terminado, addMyHe, statdic As Boolean
        Dim vistos, myOutHEs As List(Of Integer)
        Dim given, kkk, elemi As Integer
        Dim sw, esNatural, dicToClose As Boolean
        Dim ex As Exception
        Dim idProg As Integer
        Dim msj, msjTit As String
        Dim statOut As Boolean

        Try
            ' Stored on the instance before any vertex of this call is inserted.
            _epsilon = epsilon

            ' Any other breakType value leaves idEdgeType at 0, so matched edges get type 0.
            If breakType = App.ResourceLoader.ane(195493) Then
                idEdgeType = 1
            ElseIf breakType = App.ResourceLoader.ane(195322) Then
                idEdgeType = 2
            End If

            If pProgDial Is Nothing = False Then
                myPointActive = True
            End If

            If myPointActive = True Then
                ' The value 100 goes to runTIN.GetMagnitudeDivisor to get the bar maximum and
                ' step, since progress below is reported as a percentage of bytes read.
                idProg = 100
                runTIN.GetMagnitudeDivisor(idProg, progressMax, percentStep)

                pProgDial.initStep("Input Arc Tin", "Adding vertexes", 0, progressMax, percentStep)
                pProgDial.Show()
                System.Windows.Forms.Application.DoEvents()
            End If

            ' Each pass reads one whole record: two Int32 values, then ver points of 20 bytes each
            ' (two Doubles and a Single). A stream that is not made of whole records makes a read
            ' fail, and the Catch returns 1000099.
            Do While bytesLeidos < totalBytes

                If myPointActive = True Then
                    ' Progress is the percentage of bytes read. It is reported, and cancel is
                    ' checked, only after it advances by percentStep. For example, with percentStep 5 and percentDone
                    ' 23, percentShown becomes 20.
                    percentDone = CInt(bytesLeidos * 100 \ totalBytes)
                    If percentDone - percentShown >= percentStep Then
                        If pProgDial.cancelPressed = True Then
                            msj = "By pressing cancel, TIN will not be built._t" & vbCrLf & "Are you sure you want to stop process?"
                            msjTit = "ET GeoWizards-Input Arc TIN_t"
                            statOut = False
                            App.DialogHelper.ShowMessage(msj, msjTit, statOut)
                            ' Stops before the current record is read, so vertices and edge types
                            ' from earlier records stay in the TIN.
                            Return 1000001
                        End If
                        percentShown = (percentDone \ percentStep) * percentStep
                        pProgDial.progressMessage = percentShown.ToString & "%"
                        pProgDial.updateProgress("", "", percentShown)
                    End If
                End If

                nVert = fileReader.ReadInt32
                ver = fileReader.ReadInt32

                bytesLeidos = bytesLeidos + 8

                ' This value is passed to WalkBoundary and later compared with half-edge index
                ' fields. Half-edges carrying it are treated as tagged by the current record, and
                ' each typing pass resets the tag to 0. For example, nVert 10 gives the tag 13.
                nVerticesRead = nVert + 3

                myPointList = New List(Of clsPoint)

                For ijk = 1 To ver
                    aVertexx = fileReader.ReadDouble
                    dVertexy = fileReader.ReadDouble
                    aVertexz = fileReader.ReadSingle
                    bytesLeidos = bytesLeidos + 20
                    ' A point with z equal to 2147483647 is a separator between rings (a vertex
                    ' may lie on an axis). It does not affect the Z range.
                    If aVertexz <> 2147483647 Then
                        If ijk = 1 Then
                            ' When _vList holds exactly four entries, the first z of a record
                            ' replaces the range instead of widening it. This covers only the
                            ' first point; a leading separator does not reset the range.
                            If Me._vList.Count = 4 Then
                                _zmin = aVertexz
                                MaxZ = aVertexz
                            Else
                                _zmin = Math.Min(_zmin, aVertexz)
                                MaxZ = Math.Max(MaxZ, aVertexz)
                            End If
                        Else
                            _zmin = Math.Min(_zmin, aVertexz)
                            MaxZ = Math.Max(MaxZ, aVertexz)
                        End If
                    End If
                    myPointList.Add(New clsPoint(aVertexx, dVertexy, aVertexz))

                Next

                y = 0
                lista_temp = New List(Of clsVertex)
                existsOneVertex = False

                ' The loop is a counted walk over myPointList. Separator points add Nothing, so
                ' lista_temp keeps one slot per input point and the ring breaks stay in place.
                Do Until existsOneVertex = True
                    myPoint = myPointList(y)
                    If myPoint.z <> 2147483647 Then
                        pointNow = InsertVertex(myPoint.x, myPoint.y, myPoint.z)
                        ' Vertices already inserted for this record stay in the TIN when this
                        ' early return happens.
                        If pointNow Is Nothing Then Return 1000098
                        lista_temp.Add(pointNow)
                    Else
                        lista_temp.Add(Nothing)
                    End If
                    y = y + 1
                    If y = myPointList.Count Then
                        existsOneVertex = True
                    End If
                Loop

                If lista_temp.Count > 1 Then

                    ' Collapses runs of the same vertex object and runs of separators. Because
                    ' pPrevPoint starts as Nothing, a leading separator is dropped too. For
                    ' example, [A, A, B, Nothing, Nothing, C] becomes [A, B, Nothing, C].
                    pPrevPoint = Nothing
                    lista_temp2 = New List(Of clsVertex)
                    For Each pPoint In lista_temp
                        If pPoint Is pPrevPoint = False Then
                            lista_temp2.Add(pPoint)
                            pPrevPoint = pPoint
                        End If
                    Next

                    myConj = New List(Of clsHEdge)
                    conjuntos = New Collection

                    ' With two or fewer entries no edge is walked, and conjuntos stays empty.
                    If lista_temp2.Count > 2 Then
                        pointFirst = lista_temp2(0)
                        ' pointStart remembers the first vertex of the current ring so the ring
                        ' can be closed back to it when a separator is reached.
                        pointStart = pointFirst
                        For ixn = 1 To lista_temp2.Count - 1
                            pointI = lista_temp2(ixn)
                            If pointI Is Nothing = False Then

                                If pointFirst Is Nothing = False Then
                                    If pointStart Is Nothing Then pointStart = pointFirst
                                    If pointFirst Is pointI = False Then
                                        ' WalkBoundary appends the half-edges between the two
                                        ' vertices to myConj and tags them with nVerticesRead.
                                        addelem = WalkBoundary(pointFirst, pointI, nVerticesRead, myConj)
                                        If addelem < 0 Then
                                            Return addelem
                                        End If
                                    End If
                                    pointLast = pointI
                                End If

                                pointFirst = pointI
                            Else
                                ' A separator closes the ring from its last vertex back to its
                                ' first. A ring with a single vertex has no pointLast and is not
                                ' closed.
                                If pointStart Is pointLast = False Then
                                    If pointStart Is Nothing = False And pointLast Is Nothing = False Then
                                        addelem = WalkBoundary(pointLast, pointStart, nVerticesRead, myConj)
                                        If addelem < 0 Then
                                            Return addelem
                                        End If
                                    End If

                                End If
                                pointStart = Nothing
                                pointLast = Nothing
                                pointFirst = Nothing

                                ' Only edge sets ended by a separator reach conjuntos. Edges
                                ' walked after the last separator stay in myConj and are not typed
                                ' by the steps below.
                                If myConj.Count > 1 Then
                                    conjuntos.Add(myConj)
                                End If
                                myConj = New List(Of clsHEdge)
                            End If

                        Next
                    End If

                    ' myList works as a stack. A half-edge that is the twin of the next one, or of
                    ' the top of the stack, is cancelled with it into lista, which removes paths
                    ' that double back. For example, a→b, b→c, c→b, b→d leaves a→b and b→d.
                    lista = New List(Of clsHEdge)
                    conjuntos2 = New Collection
                    For Each myConj In conjuntos
                        myList = New List(Of clsHEdge)

                        Do While myConj.Count > 1
                            If myConj(0).twinHE Is myConj(1) Then
                                lista.Add(myConj(0))
                                myConj.RemoveAt(0)
                                lista.Add(myConj(0))
                                myConj.RemoveAt(0)
                            ElseIf myList.Count > 0 Then
                                If myConj(0).twinHE Is myList(myList.Count - 1) Then
                                    lista.Add(myConj(0))
                                    myConj.RemoveAt(0)
                                    lista.Add(myList(myList.Count - 1))
                                    myList.RemoveAt(myList.Count - 1)
                                Else
                                    myList.Add(myConj(0))
                                    myConj.RemoveAt(0)
                                End If
                            Else
                                myList.Add(myConj(0))
                                myConj.RemoveAt(0)
                            End If
                        Loop

                        ' The last half-edge is checked against both ends of the stack, because a
                        ' closed ring can cancel across its start.
                        If myConj.Count = 1 Then
                            If myConj(0).twinHE Is myList(0) Then
                                lista.Add(myList(0))
                                myList.RemoveAt(0)
                                lista.Add(myConj(0))
                                myConj.RemoveAt(0)
                            ElseIf myConj(0).twinHE Is myList(myList.Count - 1) Then
                                lista.Add(myConj(0))
                                myConj.RemoveAt(0)
                                lista.Add(myList(myList.Count - 1))
                                myList.RemoveAt(myList.Count - 1)
                            Else
                                myList.Add(myConj(0))
                                myConj.RemoveAt(0)
                            End If
                        End If

                        ' Cancels twin pairs that meet across the wrap-around of the ring, one
                        ' pair per pass, until the ends no longer match.
                        terminado = False
                        Do While terminado = False
                            If myList.Count > 1 Then
                                If myList(myList.Count - 1).twinHE Is myList(0) Then
                                    lista.Add(myList(myList.Count - 1))
                                    myList.RemoveAt(myList.Count - 1)
                                    lista.Add(myList(0))
                                    myList.RemoveAt(0)
                                Else
                                    terminado = True
                                End If
                            Else
                                terminado = True
                            End If
                        Loop

                        ' A leftover of one half-edge is dropped here; it is neither typed nor
                        ' reset with lista.
                        If myList.Count > 1 Then
                            conjuntos2.Add(myList)
                        End If
                    Next

                    ' Every chain in dic is keyed by its last half-edge. When a set passes through
                    ' the same target vertex more than once, it is cut after each half-edge that
                    ' ends at such a vertex.
                    dic = New Dictionary(Of clsHEdge, List(Of clsHEdge))
                    For Each myList2 In conjuntos2
                        ' vistos holds every target vertex already seen, and myOutHEs holds those
                        ' seen at least twice. For example, targets 5, 7, 5, 9 put 5 in myOutHEs.
                        vistos = New List(Of Integer)
                        myOutHEs = New List(Of Integer)

                        For Each edge In myList2
                            given = edge.TargetVertex
                            If vistos.Contains(given) Then
                                If myOutHEs.Contains(given) = False Then
                                    myOutHEs.Add(given)
                                End If
                            Else
                                vistos.Add(given)
                            End If
                        Next
                        If myOutHEs.Count > 0 Then

                            listOutHE = New List(Of clsHEdge)
                            removeoutHe = Nothing
                            kkk = 0
                            addMyHe = False

                            ' kkk stays 0, so the set is consumed from its front in walking order.
                            ' removeoutHe holds the previous half-edge, so a chain is never joined
                            ' to the key just stored for it.
                            Do While myList2.Count > 0
                                actualHE = myList2(kkk)
                                ' The twin's target is the origin of actualHE. A stored chain that
                                ' ends there is taken out of dic and extended, so pieces split at
                                ' a repeated vertex can be joined again.
                                If myOutHEs.Contains(actualHE.TargetVertex) = False Then
                                    If addMyHe = True Then
                                        listOutHE.Add(actualHE)
                                    Else
                                        If dic.Count > 0 Then
                                            For Each myHe2 In dic.Keys
                                                lastHE = myHe2
                                                If lastHE Is removeoutHe = False Then
                                                    If lastHE.TargetVertex = actualHE.twinHE.TargetVertex Then
                                                        listOutHE = dic.Item(myHe2)
                                                        dic.Remove(lastHE)
                                                        listOutHE.Add(actualHE)
                                                        addMyHe = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                        If addMyHe = False Then
                                            listOutHE = New List(Of clsHEdge)
                                            listOutHE.Add(actualHE)
                                            addMyHe = True
                                        End If
                                    End If
                                ElseIf addMyHe = True Then
                                    ' A half-edge ending at a repeated vertex closes the open
                                    ' chain, and the chain is stored under that half-edge.
                                    listOutHE.Add(actualHE)
                                    If dic.ContainsKey(actualHE) = False Then
                                        dic.Add(actualHE, listOutHE)
                                    End If
                                    listOutHE = New List(Of clsHEdge)
                                    addMyHe = False
                                Else
                                    ' No chain is open here. The half-edge either extends a stored
                                    ' chain that ends at its origin, and is re-keyed under itself,
                                    ' or it becomes a one-edge chain.
                                    statdic = False
                                    If dic.Count > 0 Then
                                        For Each myHe2 In dic.Keys
                                            lastHE = myHe2
                                            If lastHE Is removeoutHe = False Then
                                                If lastHE.TargetVertex = actualHE.twinHE.TargetVertex Then
                                                    listOutHE = dic.Item(myHe2)
                                                    dic.Remove(lastHE)
                                                    listOutHE.Add(actualHE)
                                                    If dic.ContainsKey(actualHE) = False Then
                                                        dic.Add(actualHE, listOutHE)
                                                    End If
                                                    listOutHE = New List(Of clsHEdge)
                                                    addMyHe = False
                                                    statdic = True
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If

                                    If statdic = False Then
                                        listOutHE = New List(Of clsHEdge)
                                        listOutHE.Add(actualHE)
                                        If dic.ContainsKey(actualHE) = False Then
                                            dic.Add(actualHE, listOutHE)
                                        End If
                                        listOutHE = New List(Of clsHEdge)
                                        addMyHe = False
                                    End If
                                End If
                                removeoutHe = myList2.Item(kkk)
                                myList2.RemoveAt(kkk)
                            Loop
                            ' A chain still open when the set is used up is stored under the last
                            ' half-edge removed.
                            If listOutHE.Count > 0 Then
                                dic.Add(removeoutHe, listOutHE)
                            End If
                        Else
                            ' Without repeated vertices the whole set is one chain, keyed by its
                            ' last half-edge.
                            dic.Add(myList2(myList2.Count - 1), myList2)
                        End If
                    Next

                    dic2 = New Dictionary(Of clsHEdge, List(Of clsVertex))

                    For Each myHe In dic.Keys
                        eachHE = myHe
                        cHe = dic.Item(myHe)
                        cVert = New List(Of clsVertex)

                        For Each eachHE2 In cHe
                            ' TargetVertex is 1-based, so position n in _vList is n - 1. cVert
                            ' lists the vertex each half-edge reaches, in walking order.
                            cVert.Add(Me._vList(eachHE2.TargetVertex - 1))
                        Next

                        dic2.Add(eachHE, cVert)
                    Next

                    For Each myHe In dic.Keys
                        eachHE = myHe
                        cVert = dic2.Item(eachHE)
                        cHe = dic.Item(eachHE)

                        ' Chains of two or fewer vertices are skipped, so their tagged half-edges
                        ' keep nVerticesRead as their index.
                        If cVert.Count > 2 Then
                            ' sw ends True only when OrientRing returns False and IsPointInPolygon
                            ' also returns False. In every other case sw is False.
                            esNatural = OrientRing(cVert)
                            sw = False
                            If esNatural = False Then
                                dicToClose = IsPointInPolygon(eachHE, dic2)
                                If dicToClose = True Then
                                    sw = False
                                Else
                                    sw = True
                                End If
                            End If

                            ' A tagged half-edge whose twin is in the same chain lies on a
                            ' doubled-back stretch. Both are reset to 0 so that neither is typed.
                            For Each edge In cHe
                                If edge.twinHE.index = nVerticesRead Then
                                    If cHe.Contains(edge.twinHE) Then
                                        edge.index = 0
                                        edge.twinHE.index = 0
                                    End If
                                End If
                            Next

                            ' With 195591 (the side option of Tin.PointInsertion), sw True types the twin and sw False types the edge
                            ' itself. 195596 does the opposite, and 55840 types both. Any other
                            ' value types nothing and leaves the tags in place.
                            If edgeSide = App.ResourceLoader.ane(195591) Then
                                If sw = True Then
                                    For elemi = 0 To cHe.Count - 1
                                        If cHe(elemi).index = nVerticesRead Then
                                            cHe(elemi).index = 0
                                            cHe(elemi).twinHE.edgeType = idEdgeType
                                        End If
                                    Next
                                Else
                                    For elemi = 0 To cHe.Count - 1
                                        If cHe(elemi).index = nVerticesRead Then
                                            cHe(elemi).index = 0
                                            cHe(elemi).edgeType = idEdgeType
                                        End If
                                    Next
                                End If
                            ElseIf edgeSide = App.ResourceLoader.ane(195596) Then
                                If sw = True Then
                                    For elemi = 0 To cHe.Count - 1
                                        If cHe(elemi).index = nVerticesRead Then
                                            cHe(elemi).index = 0
                                            cHe(elemi).edgeType = idEdgeType
                                        End If
                                    Next
                                Else
                                    For elemi = 0 To cHe.Count - 1
                                        If cHe(elemi).index = nVerticesRead Then
                                            cHe(elemi).index = 0
                                            cHe(elemi).twinHE.edgeType = idEdgeType
                                        End If
                                    Next
                                End If
                            ElseIf edgeSide = App.ResourceLoader.ane(55840) Then
                                For elemi = 0 To cHe.Count - 1
                                    If cHe(elemi).index = nVerticesRead Then
                                        cHe(elemi).index = 0
                                        cHe(elemi).edgeType = idEdgeType
                                        cHe(elemi).twinHE.edgeType = idEdgeType
                                    End If
                                Next
                            End If
                        End If

                    Next

                    ' Half-edges cancelled as twin pairs are untagged without being typed.
                    For elemi = 0 To lista.Count - 1
                        lista.Item(elemi).index = 0
                    Next
                End If

            Loop

            If myPointActive = True Then
                pProgDial.Hide()
                System.Windows.Forms.Application.DoEvents()
            End If

            ' The count is negated so it cannot be mistaken for one of the positive status codes.
            Return -_vList.Count
        Catch ex
            ' Vertices and edge types set before the failure are kept.
            msj = "Error: " & ex.Message & App.NativeMethods.GetNewLine()
            msjTit = "ET GeoWizards-Input Arc TIN_t"
            statOut = False
            App.DialogHelper.ShowMessage(msj, msjTit, statOut)
            Return 1000099
        End Try

    End Function

    ''' <summary>
    ''' Writes the six range values as a header, then nine coordinates for each triangle whose inDA
    ''' is above zero. It returns the negated number of triangles written, 1000001 on cancel, or
    ''' 1000099 on an exception.
    ''' </summary>
    Friend Function WriteFile(ByVal fileName As String, ByRef pProgDial As frmRun) As Integer
        Dim progressMax, progressStep As Integer
        Dim activarProgreso As Boolean
        Dim tri As clsTriangle
        Dim c As Integer

        ' FileMode.Create replaces any existing file. The file is opened before the Try, so a
        ' failure to open it reaches the caller instead of returning 1000099.
        Dim fileWriter As New BinaryWriter(File.Open(fileName, FileMode.Create))

        c = 0
        activarProgreso = False

        Dim x As Integer
        Dim msj, msjTit As String
        Dim statOut As Boolean

        Try
            If pProgDial Is Nothing = False Then
                activarProgreso = True
            End If

            If activarProgreso = True Then
                ' The bar is sized from _dtriangles, while c counts only triangles that are
                ' written.
                runTIN.GetMagnitudeDivisor(Me._dtriangles, progressMax, progressStep)

                pProgDial.initStep("Export TIN", "", 0, progressMax, progressStep)
                pProgDial.Show()
                System.Windows.Forms.Application.DoEvents()

            End If

            ' Each value is written by the BinaryWriter overload for its declared type, so the
            ' byte layout follows the types of these members.
            fileWriter.Write(_xmin)
            fileWriter.Write(_ymin)
            fileWriter.Write(_zmin)
            fileWriter.Write(_xmax)
            fileWriter.Write(MaxY)
            fileWriter.Write(MaxZ)

            For x = 0 To _tList.Count - 1
                If activarProgreso = True Then
                    Dim atProgressStep As Boolean
                    ' c counts written triangles only. While skipped triangles leave c on a
                    ' multiple of progressStep, the cancel check repeats for each of them.
                    atProgressStep = c Mod progressStep = 0
                    If atProgressStep = True Then
                        If pProgDial.cancelPressed = True Then
                            msj = "By pressing cancel, TIN will not be built._t" & vbCrLf & "Are you sure you want to stop process?"
                            msjTit = "ET GeoWizards-Export TIN_t"
                            statOut = False
                            App.DialogHelper.ShowMessage(msj, msjTit, statOut)
                            fileWriter.Close()
                            Return 1000001
                        End If
                        pProgDial.updateProgress("", "", c)
                    End If
                End If
                tri = Me._tList(x)
                ' Only triangles with inDA above zero are written. The others are skipped without
                ' changing c.
                If tri.inDA > 0 Then
                    ' The three corners come from the triangle's edge and the next two half-edges
                    ' around it, each with TargetVertex used as a 1-based position in _vList.
                    fileWriter.Write(_vList(tri.Edge.TargetVertex - 1).X)
                    fileWriter.Write(_vList(tri.Edge.TargetVertex - 1).Y)
                    fileWriter.Write(_vList(tri.Edge.TargetVertex - 1).Z)

                    fileWriter.Write(_vList(tri.Edge.nextHE.TargetVertex - 1).X)
                    fileWriter.Write(_vList(tri.Edge.nextHE.TargetVertex - 1).Y)
                    fileWriter.Write(_vList(tri.Edge.nextHE.TargetVertex - 1).Z)

                    fileWriter.Write(_vList(tri.Edge.nextHE.nextHE.TargetVertex - 1).X)
                    fileWriter.Write(_vList(tri.Edge.nextHE.nextHE.TargetVertex - 1).Y)
                    fileWriter.Write(_vList(tri.Edge.nextHE.nextHE.TargetVertex - 1).Z)

                    c = c + 1

                End If
            Next

            If activarProgreso = True Then
                pProgDial.Hide()
            End If
            fileWriter.Close()
            ' The negated count of triangles written lets the caller tell success from the
            ' positive status codes.
            Return -c
        Catch ex As Exception
            msj = "Error: " & ex.Message & App.NativeMethods.GetNewLine()
            ' The writer is closed before the message, so the file is released and keeps whatever
            ' was written before the failure.
            fileWriter.Close()
            msjTit = "ET GeoWizards-Export TIN_t"
            statOut = False
            App.DialogHelper.ShowMessage(msj, msjTit, statOut)
            Return 1000099
        End Try
    End Function

End Class
End Namespace
