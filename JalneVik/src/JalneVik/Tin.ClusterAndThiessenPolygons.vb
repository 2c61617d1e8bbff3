' Turns the triangle mesh held by Tin into two binary files. ExportMeshEdges flood-fills triangles
' with short sides into numbered clusters, using each triangle's inDA field. It then walks each
' cluster's outer boundary as half-edges, splits that boundary into runs of consecutive edges and
' writes the runs either as line groups or as closed areas. ExportVoronoiCells walks the triangles
' around each vertex after the first four and collects their centers as one cell outline per
' vertex, clipped to a widened extent box. Both write an Int32 count before Double X,Y pairs,
' drive an optional frmRun for progress and cancellation, and return zero or a negative count on
' success, 1000001 on cancel and 1000099 on error.
Imports ESRI.ArcGIS.Geometry


Imports System.Math
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Windows.Forms
Imports App

Namespace JalneVik
Partial Public Class Tin

    ''' <summary>
    ''' e is the length limit for clustering, o the output path, q selects area output (True) or
    ''' line output (False), and t is the progress form, which may be Nothing. On success the result
    ''' is minus the number of clusters traced.
    ''' </summary>
    Friend Function ExportMeshEdges(ByVal e As Double, ByVal o As String, ByVal q As Boolean, ByRef t As frmRun) As Integer

        'Fout kodes
        'Fout 1000001 - Gebruiker kanselleer
        'Fout 1000099 - Onvoorsiene Fout

        Dim bw As BinaryWriter = Nothing

        Try

            Dim cell As clsTriangle = Nothing
            Dim neighList As List(Of clsTriangle)
            Dim gtList As List(Of clsHEdge)

            Dim step1 As Integer = 1

            Dim jumpLimit As Double

            Dim Deltax As Double

            Dim Deltay As Double

            Dim deltad As Double

            Dim vertexCount As Integer

            Dim edge As clsHEdge

            Dim startID As clsHEdge

            Dim firstEdge As clsHEdge

            Dim anderHE As clsHEdge

            Dim neighEdge As clsHEdge

            Dim lEdge As clsHEdge

            Dim nList As Dictionary(Of Integer, List(Of clsHEdge))

            Dim ln As Integer

            Dim ID As Integer
            Dim ttId As Integer

            Dim gt As Integer
            Dim hCount As Integer
            Dim kl As Integer

            Dim noFieldCheck As Boolean = False

            Dim nOwnerID As Integer = 0

            Dim linePart As Dictionary(Of Integer, List(Of clsHEdge))
            Dim lp As List(Of clsHEdge)
            Dim nextOwner As clsVertex
            Dim fn As KeyValuePair(Of Integer, List(Of clsHEdge))
            Dim breakIt As Boolean = False

            Dim arr As Integer

            Dim pKey As KeyValuePair(Of Integer, List(Of clsHEdge))
            Dim bKey As KeyValuePair(Of Integer, List(Of clsHEdge))

            Dim endNode As Integer

            Dim pn As Integer

            Dim check2 As Integer
            Dim pln As List(Of clsHEdge)
            Dim nOwner As clsVertex

            Dim areaCheck As Integer


            ' With no form the method runs silently, and every later progress and cancel call is
            ' guarded by noFieldCheck.
            If Not t Is Nothing Then
                noFieldCheck = True
            End If

            If noFieldCheck = True Then
                ' The form is set up for three steps, which are advanced after clustering and
                ' again after writing.
                t.initStep(ResourceLoader.GetString(196013), ResourceLoader.GetString(69018), step1, 3, step1)
                t.Show()
                Application.DoEvents()


            End If

            ' Every triangle starts unvisited (0). Later, a value of 3 or more is a cluster label
            ' and -2 marks a triangle that has already been traced.
            For ttId = 0 To _tList.Count - 1
                _tList(ttId).inDA = 0
            Next

            ' jumpLimit is e squared because it is compared with edgeLength2 values, while
            ' getMaxSideLength is compared with e itself. For example, e = 10 gives jumpLimit =
            ' 100.
            jumpLimit = e * e

            ' FileMode.Create replaces any existing file at o.
            bw = New BinaryWriter(File.Open(o, FileMode.Create))

            ' Labels start at 3 and rise by one per cluster, so every label is above 0 and differs
            ' from the 0 and -2 markers.
            arr = 3

            neighList = New List(Of clsTriangle)

            For i As Integer = 0 To _tList.Count - 1
                If _tList(i).inDA = 0 Then
                    cell = _tList(i)

                    deltad = cell.getMaxSideLength(_vList)

                    ' Only a triangle whose longest side is under e can seed a cluster. Triangles
                    ' that fail this test and are never reached by a fill keep 0.
                    If deltad < e Then
                        ' neighList is a breadth-first queue, and cell is always its head.
                        ' Triangles are labelled when they are queued, so no triangle is queued
                        ' twice.
                        neighList.Clear()
                        neighList.Add(cell)
                        cell.inDA = arr
                        Do Until neighList.Count = 0
                            ' The edge shared with cell is already short, so only the neighbour's
                            ' other two edges are tested.
                            neighEdge = cell.Edge.twinHE


                            If neighEdge.triangle.inDA = 0 Then
                                Deltax = neighEdge.nextHE.edgeLength2(_vList)
                                Deltay = neighEdge.nextHE.nextHE.edgeLength2(_vList)



                                ' The comparison is strict. With e = 10, a neighbour whose other
                                ' sides have squared lengths 81 and 100 is not joined, because 100
                                ' is not under 100.
                                If Deltax < jumpLimit And Deltay < jumpLimit Then
                                    neighEdge.triangle.inDA = arr
                                    neighList.Add(neighEdge.triangle)

                                End If
                            End If

                            neighEdge = cell.Edge.nextHE.twinHE


                            If neighEdge.triangle.inDA = 0 Then
                                Deltax = neighEdge.nextHE.edgeLength2(_vList)
                                Deltay = neighEdge.nextHE.nextHE.edgeLength2(_vList)



                                If Deltax < jumpLimit And Deltay < jumpLimit Then
                                    neighEdge.triangle.inDA = arr
                                    neighList.Add(neighEdge.triangle)

                                End If
                            End If

                            neighEdge = cell.Edge.nextHE.nextHE.twinHE


                            If neighEdge.triangle.inDA = 0 Then
                                Deltax = neighEdge.nextHE.edgeLength2(_vList)
                                Deltay = neighEdge.nextHE.nextHE.edgeLength2(_vList)



                                If Deltax < jumpLimit And Deltay < jumpLimit Then
                                    neighEdge.triangle.inDA = arr
                                    neighList.Add(neighEdge.triangle)

                                End If
                            End If

                            ' This pops the head. The fill for this label ends when the queue is
                            ' empty.
                            neighList.RemoveAt(0)

                            If neighList.Count > 0 Then
                                cell = neighList(0)

                            End If

                        Loop
                        arr = arr + 1
                    End If

                End If
            Next


            If noFieldCheck = True Then
                ' Cancellation is only checked between phases. A cancel closes the writer and
                ' leaves the partly written file in place.
                If t.cancelPressed = True Then
                    Dim message As String = ResourceLoader.GetString(65830)
                    Dim title As String = ResourceLoader.GetString(196092)
                    Dim pStopMessage As Boolean = False
                    DialogHelper.ShowMessage(message, title, pStopMessage)
                    bw.Close()
                    Return 1000001
                Else
                    t.updateProgress(ResourceLoader.GetString(196125), "", 2)
                End If
            End If



            ' nList maps each cluster label to the one run kept for it, and is only filled when q
            ' is True.
            gtList = New List(Of clsHEdge)
            nList = New Dictionary(Of Integer, List(Of clsHEdge))



            startID = Nothing
            firstEdge = Nothing
            anderHE = Nothing
            edge = Nothing

            Dim ignoreEdge As Boolean = False
            vertexCount = 0
            For ttId = 0 To _tList.Count - 1
                ' Triangles that touch a vertex ID of 4 or less are skipped. IDs are 1-based, as
                ' the _vList(ID - 1) reads show.
                If _tList(ttId).Edge.TargetVertex > 4 And _tList(ttId).Edge.nextHE.TargetVertex > 4 And _tList(ttId).Edge.nextHE.nextHE.TargetVertex > 4 Then
                    ' Only a triangle still holding its label starts a trace. Traced triangles
                    ' become -2, so each cluster is traced once, starting from its first untraced
                    ' triangle in _tList order.
                    If _tList(ttId).inDA > 0 Then
                        cell = _tList(ttId)
                        gt = cell.inDA
                        ' gtList is kept as a cyclic list of the boundary half-edges of the region
                        ' absorbed so far, starting with the seed's three edges. hCount is the
                        ' cursor, and kl counts consecutive edges checked without absorbing
                        ' anything.
                        gtList = New List(Of clsHEdge)
                        gtList.Add(cell.Edge)
                        gtList.Add(cell.Edge.nextHE)
                        gtList.Add(cell.Edge.nextHE.nextHE)
                        hCount = 2
                        cell.inDA = -2
                        ignoreEdge = True

                    End If


                    ' ignoreEdge only turns False when a trace finishes, so it is False here
                    ' whenever this triangle started no trace.
                    If ignoreEdge = True Then
                        kl = 0

                        Do While ignoreEdge = True
                            startID = gtList(hCount)

                            ' When the triangle across the cursor edge has the same label and is
                            ' untraced, it is absorbed and its other two edges replace the cursor
                            ' edge. A traced triangle holds -2 and no longer matches gt.
                            If startID.twinHE.triangle.inDA = gt Then

                                edge = gtList(hCount).twinHE
                                cell = edge.triangle

                                If cell.inDA = gt Then
                                    If hCount > 0 Then

                                        ' If the new triangle's nextHE is the twin of the previous
                                        ' boundary edge, both sides of that edge are now inside.
                                        ' The pair cancels, only nextHE.nextHE stays, and the
                                        ' cursor steps back onto it.
                                        If gtList(hCount - 1).twinHE Is edge.nextHE Then
                                            gtList(hCount) = edge.nextHE.nextHE

                                            gtList.RemoveAt(hCount - 1)
                                            hCount = hCount - 1

                                        Else

                                            ' Otherwise nextHE takes the cursor slot, and
                                            ' nextHE.nextHE is compared with the following edge,
                                            ' wrapping to index 0 at the end of the list.
                                            gtList(hCount) = edge.nextHE

                                            If hCount = gtList.Count - 1 Then
                                                firstEdge = gtList(0)

                                                If edge.nextHE.nextHE.twinHE Is firstEdge Then

                                                    ' Removing index 0 shifts every later edge down one
                                                    ' place, so hCount drops by one to keep pointing at
                                                    ' the same edge.
                                                    gtList.Remove(firstEdge)
                                                    hCount = hCount - 1

                                                Else

                                                    ' With no match, nextHE.nextHE is inserted right
                                                    ' after nextHE so the boundary order is kept, and
                                                    ' the cursor moves onto it.
                                                    hCount = hCount + 1
                                                    gtList.Insert(hCount, edge.nextHE.nextHE)


                                                End If

                                            Else
                                                firstEdge = gtList(hCount + 1)

                                                If edge.nextHE.nextHE.twinHE Is firstEdge Then

                                                    ' The removed edge sits after the cursor, so hCount
                                                    ' does not change.
                                                    gtList.Remove(firstEdge)

                                                Else

                                                    hCount = hCount + 1
                                                    gtList.Insert(hCount, edge.nextHE.nextHE)


                                                End If


                                            End If


                                        End If
                                    Else

                                        ' At index 0 the previous boundary edge is the last one in
                                        ' the list.
                                        If gtList(gtList.Count - 1).twinHE Is edge.nextHE Then
                                            gtList(hCount) = edge.nextHE.nextHE

                                            gtList.RemoveAt(gtList.Count - 1)


                                        Else


                                            gtList(hCount) = edge.nextHE

                                            If hCount = gtList.Count - 1 Then
                                                firstEdge = gtList(0)

                                                If edge.nextHE.nextHE.twinHE Is firstEdge Then

                                                    gtList.Remove(firstEdge)
                                                    hCount = hCount - 1

                                                Else

                                                    hCount = hCount + 1
                                                    gtList.Insert(hCount, edge.nextHE.nextHE)


                                                End If

                                            Else
                                                firstEdge = gtList(hCount + 1)

                                                If edge.nextHE.nextHE.twinHE Is firstEdge Then

                                                    gtList.Remove(firstEdge)

                                                Else

                                                    hCount = hCount + 1
                                                    gtList.Insert(hCount, edge.nextHE.nextHE)


                                                End If


                                            End If

                                        End If
                                    End If

                                    ' Absorbing a triangle restarts the miss count and marks the
                                    ' triangle traced.
                                    kl = 0
                                    cell.inDA = -2
                                Else

                                    If hCount = gtList.Count - 1 Then
                                        hCount = 0
                                    Else
                                        hCount = hCount + 1
                                    End If

                                End If

                            Else

                                ' The cursor advances cyclically and the miss is counted.
                                If hCount = gtList.Count - 1 Then
                                    hCount = 0
                                Else
                                    hCount = hCount + 1
                                End If
                                kl = kl + 1
                            End If

                            ' The trace stops after a full lap plus one with nothing absorbed. For
                            ' example, a 5-edge boundary ends after 6 misses in a row.
                            If kl > gtList.Count Then
                                ignoreEdge = False

                            End If

                        Loop

                        ' Tagging the final boundary with the label lets the split below tell
                        ' whether an edge's twin is also on this boundary.
                        For i = 0 To gtList.Count - 1
                            lEdge = gtList(i)
                            lEdge.edgeType = gt
                        Next

                        ' Edges whose twin is not tagged gt are gathered into runs. An edge whose
                        ' twin is tagged closes the current run, which is stored in linePart under
                        ' the target vertex of its last edge.
                        lp = New List(Of clsHEdge)
                        linePart = New Dictionary(Of Integer, List(Of clsHEdge))

                        breakIt = False
                        If gtList.Count > 0 Then
                            ' e0 is the first boundary edge, kept for JoinedToFirstRun after
                            ' gtList has been emptied.
                            Dim e0 As clsHEdge = gtList(0)
                            Do Until gtList.Count = 0

                                lEdge = gtList(0)
                                If lEdge.twinHE.edgeType <> gt Then
                                    If breakIt = True Then
                                        lp.Add(lEdge)
                                    Else

                                        ' lEdge.twinHE.TargetVertex is the vertex where lEdge
                                        ' starts, so a stored run that ends there is reopened and
                                        ' extended.
                                        If linePart.ContainsKey(lEdge.twinHE.TargetVertex) Then
                                            lp = linePart(lEdge.twinHE.TargetVertex)

                                            linePart.Remove(lEdge.twinHE.TargetVertex)

                                            lp.Add(lEdge)
                                            breakIt = True
                                        Else
                                            lp = New List(Of clsHEdge)

                                            lp.Add(lEdge)
                                            breakIt = True

                                        End If
                                    End If


                                    ' gtList is consumed from the front, so it is empty when the
                                    ' loop ends.
                                    gtList.RemoveAt(0)
                                Else
                                    If breakIt = True Then

                                        ' Dictionary.Add throws if another run already ends at the
                                        ' same vertex, and that ends in the Catch with 1000099.
                                        linePart.Add(lp(lp.Count - 1).TargetVertex, lp)

                                        lp = New List(Of clsHEdge)
                                        breakIt = False

                                    End If


                                    gtList.RemoveAt(0)

                                End If

                            Loop

                            ' A last run that ends where the first run starts is joined in front
                            ' of it. A last run whose end key is already taken is only reported
                            ' to the debug output and is not written.
                            If lp.Count > 0 Then
                                If JoinedToFirstRun(linePart, lp, e0) Then
                                    ' The last run now leads the first run.
                                ElseIf linePart.ContainsKey(lp(lp.Count - 1).TargetVertex) = True Then
                                    Debug.Print(ResourceLoader.GetString(196204) & lp(lp.Count - 1).TargetVertex)

                                    Debug.Print(ResourceLoader.GetString(196253) & _vList(lp(lp.Count - 1).TargetVertex - 1).X & ResourceLoader.GetString(66455) & _vList(lp(lp.Count - 1).TargetVertex - 1).Y)

                                Else
                                    linePart.Add(lp(lp.Count - 1).TargetVertex, lp)
                                End If



                            End If
                        End If

                        ' ID stays 0 when there is one run or none, and the write loop below then
                        ' writes every run.
                        ID = 0
                        nextOwner = Nothing
                        breakIt = False
                        endNode = 0

                        ' With several runs, the walk starts at the end vertex of the first
                        ' linePart entry. While ContainsPoint matches that vertex against another
                        ' run, it hops to that run's key. The outer loop always exits after its
                        ' first entry, because the Do loop only finishes with breakIt True.
                        If linePart.Count > 1 Then
                            For Each fn In linePart
                                ID = fn.Key

                                Do While breakIt = False
                                    nextOwner = _vList(ID - 1)
                                    breakIt = True

                                    For Each bKey In linePart
                                        If bKey.Key <> ID Then
                                            lp = bKey.Value
                                            If ContainsPoint(nextOwner, lp) = True Then
                                                ID = bKey.Key
                                                breakIt = False
                                                Exit For
                                            End If

                                        End If
                                    Next


                                Loop

                                If breakIt = True Then
                                    Exit For
                                End If


                            Next
                        End If
                        If q = False Then
                            For Each bKey In linePart
                                pln = bKey.Value
                                ' The count covers each run's points plus its closing pair, plus
                                ' one final pair. For example, runs of 5 and 3 edges give 6 + 4 +
                                ' 1 = 11.
                                endNode = endNode + pln.Count + 1
                            Next

                            endNode = endNode + 1

                            bw.Write(endNode)

                            If linePart.Count > 1 Then


                                ' The run picked above is written first, and the loop below skips
                                ' it.
                                lp = linePart(ID)

                                For ln = 0 To lp.Count - 1

                                    bw.Write(_vList(lp(ln).TargetVertex - 1).X)

                                    bw.Write(_vList(lp(ln).TargetVertex - 1).Y)

                                Next

                                ' A _dZero pair closes each run.
                                bw.Write(_dZero)
                                bw.Write(_dZero)

                            End If

                            For Each bKey In linePart
                                If bKey.Key <> ID Then

                                    lp = bKey.Value

                                    For cLabel = 0 To lp.Count - 1


                                        bw.Write(_vList(lp(cLabel).TargetVertex - 1).X)

                                        bw.Write(_vList(lp(cLabel).TargetVertex - 1).Y)

                                    Next

                                    bw.Write(_dZero)
                                    bw.Write(_dZero)
                                End If

                            Next

                            ' A final _dZero pair ends the record.
                            bw.Write(_dZero)
                            bw.Write(_dZero)
                        Else
                            ' In area mode only one run per cluster is kept: the picked run when
                            ' there are several, otherwise the single run. A cluster with no runs
                            ' adds nothing.
                            If linePart.Count > 1 Then
                                lp = linePart(ID)

                                nList.Add(gt, lp)
                            Else
                                For Each pKey In linePart
                                    lp = pKey.Value

                                    nList.Add(gt, lp)
                                Next
                            End If
                        End If

                        ' This counts traced clusters in both modes, and its negation is the
                        ' return value.
                        vertexCount = vertexCount + 1
                    End If
                End If
            Next

            If q = True Then
                ' Areas are written only after all clusters are traced. A cluster is skipped when
                ' ContainsPoint matches its run's end vertex against any other cluster's run.
                For Each areaKey As Integer In nList.Keys

                    check2 = 0
                    breakIt = False

                    pn = areaKey
                    pln = nList(areaKey)
                    nOwner = _vList(pln(pln.Count - 1).TargetVertex - 1)

                    For Each ownerKey As Integer In nList.Keys


                        nOwnerID = ownerKey

                        If nOwnerID <> pn Then
                            lp = nList(nOwnerID)
                            If ContainsPoint(nOwner, lp) = True Then

                                breakIt = True
                                Exit For
                            End If
                        End If
                    Next

                    If breakIt = False Then

                        ' The count is the run's points plus two closing pairs. For example, a
                        ' 7-edge run writes 9, then 7 pairs and two _dZero pairs.
                        areaCheck = pln.Count + 2

                        bw.Write(areaCheck)

                        For arraycount = 0 To pln.Count - 1
                            bw.Write(_vList(pln(arraycount).TargetVertex - 1).X)

                            bw.Write(_vList(pln(arraycount).TargetVertex - 1).Y)

                        Next

                        bw.Write(_dZero)
                        bw.Write(_dZero)

                        bw.Write(_dZero)
                        bw.Write(_dZero)

                    End If




                Next
            End If


            If noFieldCheck = True Then

                If t.cancelPressed = True Then
                    Dim message As String = ResourceLoader.GetString(65830)
                    Dim title As String = ResourceLoader.GetString(196092)
                    Dim pStopMessage As Boolean = False
                    DialogHelper.ShowMessage(message, title, pStopMessage)
                    bw.Close()
                    Return 1000001
                Else
                    t.updateProgress(ResourceLoader.GetString(196268), "", 3)
                End If
            End If

            ' Triangles holding -1 go back to 0. All others, including unclustered and traced
            ' ones, are left at 1.
            For ttId = 0 To _tList.Count - 1
                If _tList(ttId).inDA = -1 Then
                    _tList(ttId).inDA = 0
                Else
                    _tList(ttId).inDA = 1
                End If
            Next

            If noFieldCheck = True Then
                t.Hide()
            End If

            bw.Close()

            ' Success returns zero or a negative number, so it cannot be confused with the
            ' positive error codes.
            Return -vertexCount


        Catch ex As Exception
            ' Any exception is shown to the user, the writer is closed while ignoring close
            ' errors, and 1000099 is returned.
            Dim message As String = ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine()
            Dim title As String = ResourceLoader.GetString(196092)
            Dim pStopMessage As Boolean = False
            DialogHelper.ShowMessage(message, title, pStopMessage)
            If Not bw Is Nothing Then
                Try
                    bw.Close()
                Catch
                End Try
            End If
            Return 1000099
        End Try


    End Function



    ''' <summary>
    ''' e is the output path, o the margin added around the extent, and q the progress form, which
    ''' may be Nothing. On success the result is minus the number of cells written.
    ''' </summary>
    Friend Function ExportVoronoiCells(ByVal e As String, ByVal o As Double, ByRef q As frmRun) As Integer

        'Fout kodes
        'Fout 1000001 - Gebruiker kanselleer
        'Fout 1000099 - Onvoorsiene Fout


        Dim xmin As Double
        Dim xmax As Double
        Dim ymin As Double
        Dim ymax As Double


        Dim cell As clsTriangle = Nothing

        Dim midX As Double
        Dim midY As Double

        Dim outerCount As Integer
        Dim innerCount As Integer
        Dim voidList As List(Of Double)
        Dim areaList As List(Of clsPoint)

        Dim vertexCount As Integer
        Dim edge As clsHEdge = Nothing
        Dim outerEdge As clsHEdge
        Dim areaCheck As Integer
        Dim circ As clsVertex
        Dim startpnt As clsPoint = Nothing
        Dim endPnt As clsPoint = Nothing

        voidList = New List(Of Double)
        areaList = New List(Of clsPoint)
        ' The file is opened before the Try, so a failure to open it reaches the caller instead of
        ' returning 1000099.
        Dim bw As BinaryWriter = New BinaryWriter(File.Open(e, FileMode.Create))

        areaCheck = 0

        Dim noFieldCheck As Boolean = False

        Try

            Dim breakloop As Boolean = False

            If Not q Is Nothing Then
                noFieldCheck = True
            End If

            If noFieldCheck = True Then
                ' GetMagnitudeDivisor fills outerCount, used as the progress total, and
                ' innerCount, used as the cancel-check interval.
                runTIN.GetMagnitudeDivisor(_dnodes, outerCount, innerCount)
                q.initStep(ResourceLoader.GetString(196347), "", 0, outerCount, innerCount)
                q.Show()
                Application.DoEvents()
            End If

            ' The box is the extent widened by o on every side, with the top taken from MaxY.
            ' voidList holds it as xmin, ymax, xmax, ymin for ClipToBoundary.
            xmin = _xmin - o
            xmax = _xmax + o
            ymin = _ymin - o
            ymax = MaxY + o
            voidList.Add(xmin)

            voidList.Add(ymax)

            voidList.Add(xmax)

            voidList.Add(ymin)


            ' The first four vertices get no cell. Every other vertex gets exactly one record.
            For i = 4 To _vList.Count - 1
                If noFieldCheck = True Then
                    ' Cancel and progress are checked every innerCount cells. innerCount must not
                    ' be zero, since it is the Mod divisor.
                    If areaCheck Mod innerCount = 0 Then
                        If q.cancelPressed = True Then
                            Dim message As String = ResourceLoader.GetString(65830)
                            Dim title As String = ResourceLoader.GetString(196382)
                            Dim pStopMessage As Boolean = False
                            DialogHelper.ShowMessage(message, title, pStopMessage)
                            bw.Close()
                            Return 1000001
                        Else
                            q.updateProgress("", "", areaCheck)
                        End If
                    End If
                End If

                circ = _vList(i)

                areaList.Clear()

                breakloop = False

                startpnt = Nothing

                edge = circ.Edge

                cell = edge.triangle

                cell.getCenter(_vList, midX, midY)

                ' The inside test is strict, so a center lying on the box edge counts as outside.
                ' The third value tags a point as inside (0) or outside (-1), and breakloop notes
                ' that at least one fell outside.
                If (midX > xmin And midX < xmax) And (midY > ymin And midY < ymax) Then
                    startpnt = New clsPoint(midX, midY, 0)

                    areaList.Add(startpnt)

                Else

                    startpnt = New clsPoint(midX, midY, -1)
                    areaList.Add(startpnt)
                    breakloop = True

                End If

                ' twinHE.nextHE.nextHE ends at the same vertex as the current half-edge, in the
                ' next triangle around that vertex. Repeating it visits each triangle of the fan
                ' once and stops on returning to the start edge, so the fan must close.
                outerEdge = edge.twinHE.nextHE.nextHE


                Do Until outerEdge Is edge
                    cell = outerEdge.triangle

                    cell.getCenter(_vList, midX, midY)

                    If (midX > xmin And midX < xmax) And (midY > ymin And midY < ymax) Then

                        endPnt = New clsPoint(midX, midY, 0)

                        areaList.Add(endPnt)

                    Else

                        endPnt = New clsPoint(midX, midY, -1)
                        areaList.Add(endPnt)
                        breakloop = True

                    End If
                    outerEdge = outerEdge.twinHE.nextHE.nextHE

                Loop

                ' Clipping only happens when some center fell outside the box. areaList is written
                ' afterwards, so whatever ClipToBoundary leaves in it is what lands in the file.
                If breakloop = True Then
                    ClipToBoundary(areaList, voidList)
                End If

                ' The count includes the vertex itself. For example, six surrounding triangles all
                ' inside the box give 7, then the vertex and six centers.
                vertexCount = areaList.Count + 1

                bw.Write(vertexCount)
                bw.Write(circ.X)
                bw.Write(circ.Y)


                For Each cPoint In areaList

                    bw.Write(cPoint.x)
                    bw.Write(cPoint.y)

                Next

                ' areaCheck counts records, drives progress and is returned negated.
                areaCheck = areaCheck + 1

            Next

            If noFieldCheck = True Then
                q.Hide()
            End If

            bw.Close()

            Return -areaCheck

        Catch ex As Exception
            ' Errors are reported, the writer is closed while ignoring close errors, and 1000099
            ' is returned.
            Dim message As String = ResourceLoader.GetString(62936) & ex.Message & NativeMethods.NewLine()
            Dim title As String = ResourceLoader.GetString(196382)
            Dim pStopMessage As Boolean = False
            DialogHelper.ShowMessage(message, title, pStopMessage)
            Try
                bw.Close()
            Catch
            End Try
            Return 1000099
        End Try
    End Function

End Class
End Namespace
