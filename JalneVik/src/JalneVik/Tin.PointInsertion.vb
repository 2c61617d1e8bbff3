' Inserts vertices into a half-edge triangulation held in _vList (vertices numbered from 1) and
' _tList, and picks the next points of lines traced across its triangles. TryInsertPoint and
' TryInsertOnEdge first rewire the mesh, via InsertVertexInTriangle or via SplitTriangle, which
' splits a shared edge and both triangles beside it into four. They then walk the spokes around
' the new vertex, flipping each unconstrained opposite edge whose InCirclePrecise value is
' negative, until the walk returns to its first spoke. SplitEdge does the same four-way split but
' tags edges through index and keeps a caller's half-edge list in chain order. NextContourPoint,
' PickNearestEdgePoint and AngleDiff choose points by comparing direction angles.
Option Strict Off
Option Explicit On

Imports App

Namespace JalneVik
Partial Public Class Tin


    ''' <summary>
    ''' Returns False when InsertVertexInTriangle yields Nothing or anything throws; otherwise the
    ''' vertex stays in the mesh and _lastTriangle holds the triangle that call returned. The walk
    ''' below assumes the new vertex is the last entry of _vList.
    ''' </summary>
    Private Function TryInsertPoint(ByVal P As clsPoint, ByRef beTriangle As clsTriangle, Optional ByVal vertexID As Integer = -1) As Boolean
        Try
            Dim newVertex As New clsVertex(P.x, P.y, P.z)
            newVertex.Id = vertexID
            Dim existTriangle As clsTriangle = InsertVertexInTriangle(beTriangle, newVertex)
            If existTriangle Is Nothing Then
                Return False
            End If
            _lastTriangle = existTriangle
            Dim flag As Boolean = False
            Dim fhe, he As clsHEdge
            ' A vertex's Edge half-edge targets that vertex, so its twin leaves it; fhe is always
            ' a spoke leaving the new vertex, and he marks where the walk must stop.
            fhe = _vList(_vList.Count - 1).Edge.twinHE
            he = fhe
            ' A flip keeps fhe and retests; a legal, hull or fixed edge advances one spoke. The
            ' loop ends once the spokes have been walked round back to he.
            Do
                ' nexthe is the edge of fhe's triangle opposite the new vertex, the only edge
                ' there that may need flipping.
                Dim nexthe As clsHEdge = fhe.nextHE
                ' A hull edge has no neighbour to flip with, so the walk just rotates to the next
                ' spoke, nexthe.nextHE.twinHE.
                If nexthe.twinHE Is Nothing Then
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
                ' A nonzero edgeType on either side marks a constrained edge, which is never
                ' flipped.
                If Not (nexthe.edgeType = 0) Or Not (nexthe.twinHE.edgeType = 0) Then
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
                ' A nonzero index on either side, as SplitEdge sets it, also keeps the edge fixed.
                If Not (nexthe.index = 0) Or Not (nexthe.twinHE.index = 0) Then
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
                ' Take fhe as new→A, nexthe as A→B and nexthe.nextHE as B→new. Then iV1 is A, iV2
                ' is B, iV4 is the new vertex and iV3 is the vertex across nexthe in ftri. Vertex
                ' numbers are 1-based and _vList is 0-based, hence the -1.
                Dim tri As clsTriangle = fhe.triangle
                Dim iV1 As Integer = nexthe.nextHE.nextHE.TargetVertex
                Dim iV2 As Integer = nexthe.TargetVertex
                Dim iV4 As Integer = nexthe.nextHE.TargetVertex
                Dim fhge As clsHEdge = nexthe.twinHE
                Dim ftri As clsTriangle = fhge.triangle
                Dim iV3 As Integer = nexthe.twinHE.nextHE.TargetVertex
                Dim incircleDet As Double = InCirclePrecise(_vList(iV1 - 1), _vList(iV2 - 1), _vList(iV4 - 1), _vList(iV3 - 1))
                If incircleDet < 0 Then      'if incircle not true, then need do edge-flip
                    ' nexthe2 is fhe itself, because the triangle has three half-edges. After the
                    ' flip fhe.nextHE becomes fhge1, so the next pass tests the edge the flip has
                    ' just placed opposite the new vertex.
                    Dim nexthe1 As clsHEdge = nexthe.nextHE
                    Dim nexthe2 As clsHEdge = nexthe1.nextHE
                    Dim fhge1 As clsHEdge = fhge.nextHE
                    Dim fhge2 As clsHEdge = fhge1.nextHE

                    ' A vertex's Edge must still target it after the flip. nexthe and fhge are
                    ' about to be retargeted, so B is moved to the spoke new→B and A to the twin
                    ' of A→iV3.
                    If _vList(nexthe.TargetVertex - 1).Edge Is nexthe Then      'check whether set of beHE for edge-pt1 is edge-flipped
                        _vList(nexthe.TargetVertex - 1).Edge = nexthe.nextHE.twinHE
                    End If
                    If _vList(fhge.TargetVertex - 1).Edge Is fhge Then          'check whether set of beHE for new-pt is edge-flipped
                        _vList(fhge.TargetVertex - 1).Edge = fhge.nextHE.twinHE
                    End If
                    ' After rewiring, tri is iV3→new, new→A, A→iV3 (nexthe, fhe, fhge1) and ftri
                    ' is new→iV3, iV3→B, B→new (fhge, fhge2, nexthe1). The shared diagonal now
                    ' joins the new vertex to iV3.
                    nexthe.TargetVertex = iV4
                    nexthe.nextHE = nexthe2
                    nexthe2.nextHE = fhge1
                    fhge1.nextHE = nexthe
                    fhge1.triangle = tri
                    tri.Edge = nexthe
                    fhge.TargetVertex = iV3
                    fhge.nextHE = fhge2
                    fhge2.nextHE = nexthe1
                    nexthe1.nextHE = fhge
                    nexthe1.triangle = ftri
                    ftri.Edge = nexthe1
                Else
                    ' The edge is legal, so the walk rotates to the next spoke around the new
                    ' vertex.
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
            Loop Until flag
            Return True
        Catch ex As Exception
            ' The error is shown to the user and turned into False; rewiring done before the
            ' exception stays in place.
            DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.GetNewLine(), ResourceLoader.GetString(198029), False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Call the edge of fhe P→Q, with baseTri (P,Q,R) on its side and WTri (Q,P,S) across it. The
    ''' vertex M is inserted on that edge, giving baseTri (M,Q,R), new1 (M,R,P), new2 (M,P,S) and
    ''' WTri (Q,M,S). Returns new2, the last triangle in _tList, or Nothing after an error; fhe must
    ''' have a twin.
    ''' </summary>
    Private Function SplitTriangle(ByRef fhe As clsHEdge, ByRef vertex As clsVertex, ByVal vertexID As Integer, ByVal insertEdge As String) As clsTriangle
        Try
            Dim baseHE As clsHEdge = fhe
            Dim WHE As clsHEdge = baseHE.twinHE
            Dim baseTri As clsTriangle = baseHE.triangle
            Dim WTri As clsTriangle = WHE.triangle

            ' inDA passes from each old triangle to the new triangle carved from it: baseTri to
            ' new1 and WTri to new2.
            Dim myInDA1 As Integer = baseTri.inDA
            Dim myInDA2 As Integer = WTri.inDA

            Dim ehe1 As clsHEdge = baseHE.nextHE
            Dim ehe2 As clsHEdge = ehe1.nextHE
            Dim ehe3 As clsHEdge = WHE.nextHE
            Dim ehe4 As clsHEdge = ehe3.nextHE

            ' The vertex is appended, so its 1-based number insertV equals the new _vList count.
            ' The two empty triangles added next are new1 (Count - 2) and new2 (Count - 1).
            _vList.Add(vertex)
            Dim insertV As Integer = _vList.Count

            _tList.Add(New clsTriangle())
            _tList.Add(New clsTriangle())
            Dim newhe1 As New clsHEdge(baseHE.nextHE.TargetVertex, insertV)
            Dim newhe2 As New clsHEdge(insertV, baseHE.nextHE.TargetVertex)

            newhe1.nextHE = baseHE
            newhe1.twinHE = newhe2
            newhe1.triangle = baseTri
            ' newhe1 and newhe2 form the new spoke R–M. Each half takes vertexID as its edgeType
            ' only when insertEdge equals the string for its side or the string shared by both
            ' sides. TryInsertOnEdge passes vertexID 0, so with that caller both halves stay 0.
            If insertEdge = ResourceLoader.GetString(195591) Or insertEdge = ResourceLoader.GetString(55840) Then
                newhe1.edgeType = vertexID
            Else
                newhe1.edgeType = 0
            End If


            Dim newhe3 As New clsHEdge(WHE.TargetVertex, insertV)
            Dim newhe4 As New clsHEdge(insertV, WHE.TargetVertex)

            newhe3.nextHE = newhe2
            newhe3.twinHE = newhe4
            newhe3.triangle = _tList(_tList.Count - 2)
            ' newhe3 (P→M) and newhe4 (M→P) are the halves of the split edge next to P, so they
            ' inherit the edgeType of baseHE and WHE. baseHE and WHE themselves become the M–Q
            ' halves.
            newhe3.edgeType = baseHE.edgeType

            Dim newhe5 As New clsHEdge(WHE.nextHE.TargetVertex, insertV)
            Dim newhe6 As New clsHEdge(insertV, WHE.nextHE.TargetVertex)

            newhe5.nextHE = newhe4
            newhe5.twinHE = newhe6
            newhe5.triangle = _tList(_tList.Count - 1)

            ' This must run before WHE.nextHE is set to newhe6. WHE is about to target M instead
            ' of P, and P's replacement is the twin of ehe3 (P→S), which is read while WHE.nextHE
            ' is still ehe3.
            If (_vList(WHE.TargetVertex - 1).Edge Is WHE) Then      'check whether set of beHE for edge-pt1 is edge-flipped
                _vList(WHE.TargetVertex - 1).Edge = WHE.nextHE.twinHE
            End If

            newhe2.nextHE = ehe2
            newhe2.twinHE = newhe1
            newhe2.triangle = _tList(_tList.Count - 2)

            If insertEdge = ResourceLoader.GetString(195596) Or insertEdge = ResourceLoader.GetString(55840) Then
                newhe2.edgeType = vertexID
            Else
                newhe2.edgeType = 0
            End If

            newhe4.nextHE = ehe3
            newhe4.twinHE = newhe3
            newhe4.triangle = _tList(_tList.Count - 1)
            newhe4.edgeType = WHE.edgeType
            newhe6.nextHE = ehe4
            newhe6.twinHE = newhe5
            newhe6.triangle = WTri

            ' The outer edges are relinked: ehe1 stays in baseTri, ehe2 moves to new1, ehe3 moves
            ' to new2, and ehe4 stays in WTri after newhe6.
            ehe1.nextHE = newhe1
            ehe2.nextHE = newhe3
            ehe2.triangle = _tList(_tList.Count - 2)
            ehe3.nextHE = newhe5
            ehe3.triangle = _tList(_tList.Count - 1)

            ' Retargeting WHE to M also shortens baseHE to M→Q, since a half-edge's start is its
            ' twin's target.
            WHE.TargetVertex = insertV
            WHE.nextHE = newhe6

            ' Each triangle's Edge is reset to a half-edge inside it. The new vertex's Edge
            ' becomes WHE (Q→M), whose twin baseHE is where the legalisation walk starts.
            baseTri.Edge = baseHE
            _tList(_tList.Count - 2).Edge = newhe2
            _tList(_tList.Count - 1).Edge = newhe4
            _tList(_tList.Count - 2).inDA = myInDA1
            _tList(_tList.Count - 1).inDA = myInDA2
            WTri.Edge = newhe6
            _vList(insertV - 1).Edge = WHE
            Return _tList(_tList.Count - 1)
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.GetNewLine(), ResourceLoader.GetString(198054), False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Performs the same four-way split as SplitTriangle around the edge of fhe. Here the spoke
    ''' half newhe1 (R→M) gets index = vertexID, and both halves next to P copy edgeType and index
    ''' from baseHE and WHE. It sets _lastTriangle to new2 and returns newhe1, which lies in
    ''' baseTri, or Nothing after an error.
    ''' </summary>
    Private Function SplitEdge(ByRef fhe As clsHEdge, ByRef vertex As clsVertex, ByVal vertexID As Integer, ByRef newbeHEList As List(Of clsHEdge)) As clsHEdge
        Try
            Dim baseHE As clsHEdge = fhe
            Dim WHE As clsHEdge = baseHE.twinHE
            Dim baseTri As clsTriangle = baseHE.triangle
            Dim WTri As clsTriangle = WHE.triangle
            Dim ehe1 As clsHEdge = baseHE.nextHE
            Dim ehe2 As clsHEdge = ehe1.nextHE
            Dim ehe3 As clsHEdge = WHE.nextHE
            Dim ehe4 As clsHEdge = ehe3.nextHE

            _vList.Add(vertex)
            Dim insertV As Integer = _vList.Count

            _tList.Add(New clsTriangle())
            _tList.Add(New clsTriangle())
            Dim newhe1 As New clsHEdge(baseHE.nextHE.TargetVertex, insertV)
            Dim newhe2 As New clsHEdge(insertV, baseHE.nextHE.TargetVertex)

            newhe1.nextHE = baseHE
            newhe1.twinHE = newhe2
            newhe1.triangle = baseTri
            newhe1.index = vertexID


            Dim newhe3 As New clsHEdge(WHE.TargetVertex, insertV)
            Dim newhe4 As New clsHEdge(insertV, WHE.TargetVertex)

            newhe3.nextHE = newhe2
            newhe3.twinHE = newhe4
            newhe3.triangle = _tList(_tList.Count - 2)
            newhe3.edgeType = baseHE.edgeType
            newhe3.index = baseHE.index

            ' newbeHEList keeps split half-edges in chain order. baseHE now runs M→Q, so P→M
            ' (newhe3) goes directly before it; Contains and IndexOf find only the first
            ' occurrence.
            If newbeHEList.Contains(baseHE) Then
                Dim indx As Integer = newbeHEList.IndexOf(baseHE)
                newbeHEList.Insert(indx, newhe3)
            End If

            Dim newhe5 As New clsHEdge(WHE.nextHE.TargetVertex, insertV)
            Dim newhe6 As New clsHEdge(insertV, WHE.nextHE.TargetVertex)

            newhe5.nextHE = newhe4
            newhe5.twinHE = newhe6
            newhe5.triangle = _tList(_tList.Count - 1)

            ' As in SplitTriangle, this must come before WHE is retargeted and WHE.nextHE is
            ' replaced.
            If (_vList(WHE.TargetVertex - 1).Edge Is WHE) Then      'check whether set of beHE for edge-pt1 is edge-flipped
                _vList(WHE.TargetVertex - 1).Edge = WHE.nextHE.twinHE
            End If

            newhe2.nextHE = ehe2
            newhe2.twinHE = newhe1
            newhe2.triangle = _tList(_tList.Count - 2)

            newhe4.nextHE = ehe3
            newhe4.twinHE = newhe3
            newhe4.triangle = _tList(_tList.Count - 1)
            newhe4.edgeType = WHE.edgeType
            newhe4.index = WHE.index

            ' WHE now runs Q→M, so M→P (newhe4) follows it at indx + 1. Example: a list [X, WHE]
            ' becomes [X, WHE, newhe4].
            If newbeHEList.Contains(WHE) Then
                Dim indx As Integer = newbeHEList.IndexOf(WHE)
                newbeHEList.Insert(indx + 1, newhe4)
            End If

            newhe6.nextHE = ehe4
            newhe6.twinHE = newhe5
            newhe6.triangle = WTri

            ehe1.nextHE = newhe1

            ehe2.nextHE = newhe3
            ehe2.triangle = _tList(_tList.Count - 2)

            ehe3.nextHE = newhe5
            ehe3.triangle = _tList(_tList.Count - 1)

            WHE.TargetVertex = insertV
            WHE.nextHE = newhe6

            baseTri.Edge = baseHE
            _tList(_tList.Count - 2).Edge = newhe2
            _tList(_tList.Count - 1).Edge = newhe4
            WTri.Edge = newhe6
            _vList(insertV - 1).Edge = WHE

            ' _lastTriangle is set here rather than by a caller, pointing at new2.
            _lastTriangle = _tList(_tList.Count - 1)
            Return newhe1
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.GetNewLine(), ResourceLoader.GetString(198081), False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inserts P on the edge of beHE through SplitTriangle, so beHE must have a twin, then
    ''' legalises around the new vertex the same way TryInsertPoint does. vertexID is stored only on
    ''' the vertex. SplitTriangle gets 0 with the both-sides string, so the new spoke stays
    ''' flippable while the split edge keeps its edgeType.
    ''' </summary>
    Private Function TryInsertOnEdge(ByVal P As clsPoint, ByRef beHE As clsHEdge, Optional ByVal vertexID As Integer = -1) As Boolean
        Try
            Dim newVertex As New clsVertex(P.x, P.y, P.z)
            newVertex.Id = vertexID
            Dim existTriangle As clsTriangle = SplitTriangle(beHE, newVertex, 0, ResourceLoader.GetString(55840))
            If existTriangle Is Nothing Then
                Return False
            End If
            _lastTriangle = existTriangle
            Dim flag As Boolean = False
            Dim fhe, he As clsHEdge
            ' The split leaves the vertex's Edge as WHE (Q→M), so the walk starts at baseHE (M→Q)
            ' inside baseTri, whose opposite edge is Q→R.
            fhe = _vList(_vList.Count - 1).Edge.twinHE
            he = fhe
            Do
                Dim nexthe As clsHEdge = fhe.nextHE
                If nexthe.twinHE Is Nothing Then
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
                If Not (nexthe.edgeType = 0) Or Not (nexthe.twinHE.edgeType = 0) Then
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
                If Not (nexthe.index = 0) Or Not (nexthe.twinHE.index = 0) Then
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
                Dim tri As clsTriangle = fhe.triangle
                Dim iV1 As Integer = nexthe.nextHE.nextHE.TargetVertex
                Dim iV2 As Integer = nexthe.TargetVertex
                Dim iV4 As Integer = nexthe.nextHE.TargetVertex
                Dim fhge As clsHEdge = nexthe.twinHE
                Dim ftri As clsTriangle = fhge.triangle
                Dim iV3 As Integer = nexthe.twinHE.nextHE.TargetVertex
                Dim incircleDet As Double = InCirclePrecise(_vList(iV1 - 1), _vList(iV2 - 1), _vList(iV4 - 1), _vList(iV3 - 1))
                ' The opposite edge is flipped and retested exactly as in TryInsertPoint, with the
                ' same Edge-pointer updates first.
                If incircleDet < 0 Then      'if incircle not true, then need do edge-flip
                    Dim nexthe1 As clsHEdge = nexthe.nextHE
                    Dim nexthe2 As clsHEdge = nexthe1.nextHE
                    Dim fhge1 As clsHEdge = fhge.nextHE
                    Dim fhge2 As clsHEdge = fhge1.nextHE

                    If _vList(nexthe.TargetVertex - 1).Edge Is nexthe Then      'check whether set of beHE for edge-pt1 is edge-flipped
                        _vList(nexthe.TargetVertex - 1).Edge = nexthe.nextHE.twinHE
                    End If
                    If _vList(fhge.TargetVertex - 1).Edge Is fhge Then          'check whether set of beHE for new-pt is edge-flipped
                        _vList(fhge.TargetVertex - 1).Edge = fhge.nextHE.twinHE
                    End If
                    nexthe.TargetVertex = iV4
                    nexthe.nextHE = nexthe2
                    nexthe2.nextHE = fhge1
                    fhge1.nextHE = nexthe
                    fhge1.triangle = tri
                    tri.Edge = nexthe
                    fhge.TargetVertex = iV3
                    fhge.nextHE = fhge2
                    fhge2.nextHE = nexthe1
                    nexthe1.nextHE = fhge
                    nexthe1.triangle = ftri
                    ftri.Edge = nexthe1
                Else
                    fhe = nexthe.nextHE.twinHE
                    If (fhe Is he) Then
                        flag = True
                    End If
                    Continue Do
                End If
            Loop Until flag
            Return True
        Catch ex As Exception
            DialogHelper.ShowMessage(ResourceLoader.GetString(62936) & ex.Message & NativeMethods.GetNewLine(), ResourceLoader.GetString(198116), False)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Takes three half-edges and one point list per edge. It finds two lists whose leading
    ''' directions are opposite within 5 degrees and passes their second points, plus the third
    ''' list's leading segment, to ClosestPointOnSegment. It then drops the used point from each
    ''' matched list holding more than two. Returns Nothing on wrong counts, a missing stored list,
    ''' no matching pair or any exception.
    ''' </summary>
    Private Function NextContourPoint(ByRef currentHE As List(Of clsHEdge), ByRef insertTriangle As List(Of List(Of clsPoint)), ByRef triangleStorage As Dictionary(Of String, List(Of clsPoint))) As clsPoint
        Dim angle1 As Double
        Dim angle2 As Double
        Dim angle3 As Double
        Dim targetCPoint As clsPoint
        Dim clockwise1, clockwise2, clockwise3 As Boolean
        Dim key1 As String = String.Empty
        Dim key2 As String = String.Empty
        Dim key3 As String = String.Empty
        Dim tPoint1 As clsPoint = Nothing
        Dim tPoint2 As clsPoint = Nothing
        Dim tPoint3 As clsPoint = Nothing

        Dim tNewPoint1 As clsPoint = Nothing
        Dim tNewPoint2 As clsPoint = Nothing
        Dim tNewPoint3 As clsPoint = Nothing
        ' Five degrees in radians, about 0.0873.
        Dim deviationAng As Double = Pi / 180 * 5
        Dim newPoint1 As List(Of clsPoint)
        Dim newPoint2 As List(Of clsPoint)
        Dim newPoint3 As List(Of clsPoint)
        Try
            If (currentHE.Count <> 3) Or (insertTriangle.Count <> 3) Then
                Return Nothing
            End If

            ' A Nothing entry means that edge's points come from triangleStorage, keyed by the
            ' formatted x and y of the edge midpoint. Such lists are read from the end (last
            ' point, then the one before), while insertTriangle lists are read from the start.
            ' clockwise records which end was used, so the same end is trimmed later.
            If insertTriangle(0) Is Nothing Then
                Dim he As clsHEdge = currentHE(0)
                Dim tX As Double = (_vList((he.TargetVertex - 1)).X + _vList((he.twinHE.TargetVertex - 1)).X) / 2
                Dim tY As Double = (_vList((he.TargetVertex - 1)).Y + _vList((he.twinHE.TargetVertex - 1)).Y) / 2
                key1 = tX.ToString(ResourceLoader.GetString(176148)) + ResourceLoader.GetString(63065) + tY.ToString(ResourceLoader.GetString(176148))
                If triangleStorage.ContainsKey(key1) Then
                    newPoint1 = triangleStorage(key1)   'newPoint is the vertice list for the middle point of the original HE
                    tPoint1 = newPoint1(newPoint1.Count - 1)
                    tNewPoint1 = newPoint1(newPoint1.Count - 2)
                    clockwise1 = False
                Else
                    Return Nothing
                End If
            Else
                ' A list needs at least two points to give a direction.
                If insertTriangle(0).Count > 1 Then
                    newPoint1 = insertTriangle(0)
                    tPoint1 = newPoint1(0)
                    tNewPoint1 = newPoint1(1)
                    clockwise1 = True
                Else
                    Return Nothing
                End If
            End If

            ' Direction from tPoint1 to tNewPoint1; negative Atan2 results get 2π added, so the
            ' angle lies in [0, 2π).
            angle1 = Math.Atan2(tNewPoint1.y - tPoint1.y, tNewPoint1.x - tPoint1.x)
            If angle1 < 0 Then angle1 += 2 * Pi

            If insertTriangle(1) Is Nothing Then
                Dim he As clsHEdge = currentHE(1)
                Dim tX As Double = (_vList((he.TargetVertex - 1)).X + _vList((he.twinHE.TargetVertex - 1)).X) / 2
                Dim tY As Double = (_vList((he.TargetVertex - 1)).Y + _vList((he.twinHE.TargetVertex - 1)).Y) / 2
                key2 = tX.ToString(ResourceLoader.GetString(176148)) + ResourceLoader.GetString(63065) + tY.ToString(ResourceLoader.GetString(176148))
                If triangleStorage.ContainsKey(key2) Then
                    newPoint2 = triangleStorage(key2)   'newPoint is the vertice list for the middle point of the original HE
                    tPoint2 = newPoint2(newPoint2.Count - 1)
                    tNewPoint2 = newPoint2(newPoint2.Count - 2)
                    clockwise2 = False
                Else
                    Return Nothing
                End If
            Else
                If insertTriangle(1).Count > 1 Then
                    newPoint2 = insertTriangle(1)
                    tPoint2 = newPoint2(0)
                    tNewPoint2 = newPoint2(1)
                    clockwise2 = True
                Else
                    Return Nothing
                End If
            End If

            angle2 = Math.Atan2(tNewPoint2.y - tPoint2.y, tNewPoint2.x - tPoint2.x)
            If angle2 < 0 Then angle2 += 2 * Pi

            If insertTriangle(2) Is Nothing Then
                Dim he As clsHEdge = currentHE(2)
                Dim tX As Double = (_vList((he.TargetVertex - 1)).X + _vList((he.twinHE.TargetVertex - 1)).X) / 2
                Dim tY As Double = (_vList((he.TargetVertex - 1)).Y + _vList((he.twinHE.TargetVertex - 1)).Y) / 2
                key3 = tX.ToString(ResourceLoader.GetString(176148)) + ResourceLoader.GetString(63065) + tY.ToString(ResourceLoader.GetString(176148))
                If triangleStorage.ContainsKey(key3) Then
                    newPoint3 = triangleStorage(key3)   'newPoint is the vertice list for the middle point of the original HE
                    tPoint3 = newPoint3(newPoint3.Count - 1)
                    tNewPoint3 = newPoint3(newPoint3.Count - 2)
                    clockwise3 = False
                Else
                    Return Nothing
                End If
            Else
                If insertTriangle(2).Count > 1 Then
                    newPoint3 = insertTriangle(2)
                    tPoint3 = newPoint3(0)
                    tNewPoint3 = newPoint3(1)
                    clockwise3 = True
                Else
                    Return Nothing
                End If
            End If

            angle3 = Math.Atan2(tNewPoint3.y - tPoint3.y, tNewPoint3.x - tPoint3.x)
            If angle3 < 0 Then angle3 += 2 * Pi

            ' Two directions count as opposite when their difference is within deviationAng of π.
            ' Example: angle1 = 0.10 and angle2 = 3.19 give |3.09 - π| ≈ 0.05 < 0.0873, a match.
            ' angle1 = 0.01 and angle2 = 6.27 point the same way and give ≈ 3.12, no match. Pairs
            ' are tried in the order 1–2, 2–3, 3–1, and the first match wins.
            If (Math.Abs(Math.Abs(angle1 - angle2) - Pi) < deviationAng) Then
                targetCPoint = ClosestPointOnSegment(tNewPoint1, tNewPoint2, tNewPoint3, tPoint3)
                ' Trimming only when more than two points remain leaves every list able to give a
                ' direction later. Example: a list of 3 drops to 2, while a list of 2 is kept as
                ' is.
                If newPoint1.Count > 2 Then
                    If clockwise1 Then
                        newPoint1.RemoveAt(0)
                        insertTriangle(0) = newPoint1
                    Else
                        newPoint1.RemoveAt(newPoint1.Count - 1)
                        ' A storage list loses its last point, the end it was read from, and is
                        ' stored again under the same key.
                        triangleStorage.Remove(key1)
                        triangleStorage.Add(key1, newPoint1)
                    End If
                End If
                If newPoint2.Count > 2 Then
                    If clockwise2 Then
                        newPoint2.RemoveAt(0)
                        insertTriangle(1) = newPoint2
                    Else
                        newPoint2.RemoveAt(newPoint2.Count - 1)
                        triangleStorage.Remove(key2)
                        triangleStorage.Add(key2, newPoint2)
                    End If
                End If
            ElseIf (Math.Abs(Math.Abs(angle2 - angle3) - Pi) < deviationAng) Then
                ' Same handling with lists 2 and 3 matched and list 1 supplying the segment.
                targetCPoint = ClosestPointOnSegment(tNewPoint2, tNewPoint3, tNewPoint1, tPoint1)
                If newPoint2.Count > 2 Then
                    If clockwise2 Then
                        newPoint2.RemoveAt(0)
                        insertTriangle(1) = newPoint2
                    Else
                        newPoint2.RemoveAt(newPoint2.Count - 1)
                        triangleStorage.Remove(key2)
                        triangleStorage.Add(key2, newPoint2)
                    End If
                End If
                If newPoint3.Count > 2 Then
                    If clockwise3 Then
                        newPoint3.RemoveAt(0)
                        insertTriangle(2) = newPoint3
                    Else
                        newPoint3.RemoveAt(newPoint3.Count - 1)
                        triangleStorage.Remove(key3)
                        triangleStorage.Add(key3, newPoint3)
                    End If
                End If
            ElseIf (Math.Abs(Math.Abs(angle3 - angle1) - Pi) < deviationAng) Then
                ' Same handling with lists 3 and 1 matched and list 2 supplying the segment.
                targetCPoint = ClosestPointOnSegment(tNewPoint3, tNewPoint1, tNewPoint2, tPoint2)
                If newPoint1.Count > 2 Then
                    If clockwise1 Then
                        newPoint1.RemoveAt(0)
                        insertTriangle(0) = newPoint1
                    Else
                        newPoint1.RemoveAt(newPoint1.Count - 1)
                        triangleStorage.Remove(key1)
                        triangleStorage.Add(key1, newPoint1)
                    End If
                End If
                If newPoint3.Count > 2 Then
                    If clockwise3 Then
                        newPoint3.RemoveAt(0)
                        insertTriangle(2) = newPoint3
                    Else
                        newPoint3.RemoveAt(newPoint3.Count - 1)
                        triangleStorage.Remove(key3)
                        triangleStorage.Add(key3, newPoint3)
                    End If
                End If
            Else
                Return Nothing
            End If
            Return targetCPoint

        Catch
            ' Any exception returns Nothing without showing a message.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Candidates are the midpoint of triHE's edge, triHE's target vertex and the midpoint of the
    ''' next edge. It picks the one whose direction from beHEList(0) is closest to the direction
    ''' from beHEList(1) to beHEList(0), so the line keeps its heading. The point's z stays 0;
    ''' Nothing is returned if beHEList has fewer than two points or anything throws.
    ''' </summary>
    Private Function PickNearestEdgePoint(ByRef triHE As clsHEdge, ByRef beHEList As List(Of clsPoint)) As clsPoint
        Dim angle1, angle2 As Double
        Dim targetCPoint As clsPoint
        Dim minAngle, minDm As Double
        Dim tTestVX, tTestVY, tTestP1X, tTestP1Y, tTestP2X, tTestP2Y As Double
        Try
            targetCPoint = New clsPoint(0, 0, 0)
            tTestVX = (_vList((triHE.TargetVertex - 1)).X + _vList((triHE.twinHE.TargetVertex - 1)).X) / 2
            tTestVY = (_vList((triHE.TargetVertex - 1)).Y + _vList((triHE.twinHE.TargetVertex - 1)).Y) / 2
            tTestP1X = _vList((triHE.TargetVertex - 1)).X
            tTestP1Y = _vList((triHE.TargetVertex - 1)).Y
            tTestP2X = (_vList((triHE.nextHE.TargetVertex - 1)).X + _vList((triHE.nextHE.twinHE.TargetVertex - 1)).X) / 2
            tTestP2Y = (_vList((triHE.nextHE.TargetVertex - 1)).Y + _vList((triHE.nextHE.twinHE.TargetVertex - 1)).Y) / 2

            Dim tempPoint As clsPoint = beHEList(0)
            angle1 = Math.Atan2(tTestVY - tempPoint.y, tTestVX - tempPoint.x)
            If angle1 < 0 Then angle1 += 2 * Pi
            minAngle = Math.Atan2(tTestP1Y - tempPoint.y, tTestP1X - tempPoint.x)
            If minAngle < 0 Then minAngle += 2 * Pi
            Dim angle4 As Double = Math.Atan2(tTestP2Y - tempPoint.y, tTestP2X - tempPoint.x)
            If angle4 < 0 Then angle4 += 2 * Pi

            Dim tX, tY As Double
            tX = beHEList(1).x
            tY = beHEList(1).y

            angle2 = Math.Atan2(tempPoint.y - tY, tempPoint.x - tX)
            If angle2 < 0 Then angle2 += 2 * Pi
            ' The nested tests pick the smallest of the three AngleDiff values; ties favour the
            ' edge midpoint, then the vertex, then the next midpoint. Example: beHEList(1) = (0,0)
            ' and beHEList(0) = (1,0) give angle2 = 0. Candidates at angles 0.05, π/2 and 3π/2
            ' differ by 0.05, 1.57 and 1.57, so the edge midpoint wins.
            minDm = AngleDiff(angle2, angle1)
            If AngleDiff(angle2, minAngle) < minDm Then
                minDm = AngleDiff(angle2, minAngle)
                If AngleDiff(angle2, angle4) < minDm Then
                    targetCPoint.x = tTestP2X
                    targetCPoint.y = tTestP2Y
                Else

                    targetCPoint.x = tTestP1X
                    targetCPoint.y = tTestP1Y
                End If
            ElseIf AngleDiff(angle2, angle4) < minDm Then
                targetCPoint.x = tTestP2X
                targetCPoint.y = tTestP2Y
            Else
                targetCPoint.x = tTestVX
                targetCPoint.y = tTestVY
            End If
            PickNearestEdgePoint = targetCPoint
        Catch
            PickNearestEdgePoint = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Smallest angle between two directions; for inputs in [0, 2π) the result lies in [0, π].
    ''' Example: a = 0.1 and b = 6.2 give d = 6.1, and the function returns 2π - 6.1 ≈ 0.18.
    ''' </summary>
    Private Function AngleDiff(ByVal a As Double, ByVal b As Double) As Double
        Dim d As Double = Math.Abs(a - b)
        Return Math.Min(d, 2 * Pi - d)
    End Function


End Class
End Namespace
