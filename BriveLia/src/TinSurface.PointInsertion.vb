' Inserts new vertices into a half-edge triangulation, restores the Delaunay property around them,
' and picks points used to smooth lines through triangles. Vertices live in _vList and triangles
' in _tList. DestinationVertex holds 1-based vertex numbers, and the split code keeps each
' vertex's he as a half-edge ending at that vertex. SplitTriangle and SplitEdgeWithVertex cut the
' edge between two triangles into four triangles, appending the new vertex and two triangles to
' the lists. The insert methods then walk the half-edges around that newest vertex and flip any
' edge that fails InCirclePrecise, unless it lies on the border or carries a nonzero edgeType or
' index. FindSmoothingPoint and PickClosestPoint read vertex coordinates only to build midpoints
' and directions, and return points without changing the mesh.
Partial Public Class TinSurface

    ''' <summary>
    ''' Builds a vertex from n's coordinates, lets SplitTriangle insert it, then legalizes the edges
    ''' around it. Returns False when the split yields Nothing or an exception is logged, and True
    ''' once the walk around the new vertex is complete.
    ''' </summary>
    Private Function InsertPointInTriangle(ByVal n As clsPoint, ByRef startTriangle As clsTriangle) As Boolean

        Try

            Dim v As New clsVertex(n.X, n.Y, n.Z)
            Dim T As clsTriangle
            Dim Exists As Boolean, firstHE As clsHEdge

            ' The split appends v as the last entry of _vList, and the walk below relies on that
            ' to find it.
            T = SplitTriangle(startTriangle, v)
            If T Is Nothing Then
                Return False
            Else
                _lastTriangle = T
            End If

            Exists = False
            ' The newest vertex's he ends at it, so its twin starts at the new vertex P. firstHE
            ' marks where the walk around P began; the loop ends when the walk comes back to it.
            Dim tHE As clsHEdge = _vList(_vList.Count - 1).he.twinHE
            firstHE = tHE
            Do
                ' he is the edge of tHE's triangle that lies opposite P, and it is the only flip
                ' candidate in this step.
                Dim he As clsHEdge = tHE.nextHE
                If he.twinHE Is Nothing Then
                    'Border.. Go on
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then Exists = True
                    Continue Do
                End If

                ' A nonzero edgeType on either half-edge marks a constraint, which is never
                ' flipped, so constraints survive insertion.
                If he.edgeType <> 0 Or he.twinHE.edgeType <> 0 Then
                    'Constraint. 
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then Exists = True
                    Continue Do
                End If
                ' A nonzero index on either side also blocks the flip; SplitEdgeWithVertex stores
                ' its edgeType argument there.
                If he.index <> 0 Or he.twinHE.index <> 0 Then
                    'If index <> 0 Then 2 edges are facing the same place...
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then Exists = True
                    Continue Do
                End If

                Dim ftri As clsTriangle 'Triangle opposite
                Dim v1 As Integer, v2 As Integer, v3 As Integer, v4 As Integer  'Verteces affected
                Dim ang As Double, he1 As clsHEdge
                Dim heB As clsHEdge, heC As clsHEdge
                Dim heE As clsHEdge, heF As clsHEdge

                ftri = tHE.triangle
                ' With tHE running from P to A and he from A to B, v1 is A (he.nextHE.nextHE is
                ' tHE), v2 is B, v3 is P and v4 is the vertex Q across he. The numbers are
                ' 1-based, hence the -1 when indexing _vList.
                v1 = he.nextHE.nextHE.DestinationVertex
                v2 = he.DestinationVertex '(vertex in question)
                v3 = he.nextHE.DestinationVertex
                he1 = he.twinHE
                T = he1.triangle
                v4 = he.twinHE.nextHE.DestinationVertex


                ' A negative result on A, B, P, Q replaces edge AB by PQ; zero or a positive
                ' result keeps AB.
                ang = InCirclePrecise(_vList.Item(v1 - 1), _vList.Item(v2 - 1), _
                         _vList.Item(v3 - 1), _vList.Item(v4 - 1))

                'Check if Delaunay
                If ang < 0 Then 'Flip Edge
                    ' heC is tHE itself, because he was reached as tHE.nextHE.
                    heB = he.nextHE    'HE1 - 1:1 from opposite triangle 
                    heC = heB.nextHE   'HE1 - 1:2
                    heE = he1.nextHE   'HE2 - 1:1
                    heF = heE.nextHE   'HE2 - 1:2

                    ' B and A are moved off he and he1 first, because those two half-edges stop
                    ' ending at them. P-to-B and Q-to-A are still valid after the flip.
                    If _vList(he.DestinationVertex - 1).he Is he Then _vList(he.DestinationVertex - 1).he = he.nextHE.twinHE
                    If _vList(he1.DestinationVertex - 1).he Is he1 Then _vList(he1.DestinationVertex - 1).he = he1.nextHE.twinHE

                    ' he becomes Q to P in triangle P, A, Q. Since tHE.nextHE is now heE (A to Q),
                    ' the next pass tests the new opposite edge without advancing.
                    he.DestinationVertex = v3
                    he.nextHE = heC
                    heC.nextHE = heE
                    heE.nextHE = he
                    heE.triangle = ftri
                    ftri.he = he

                    ' he1 becomes P to Q in triangle P, Q, B, which reuses T, the triangle across
                    ' the old edge, and takes heB into it.
                    he1.DestinationVertex = v4
                    he1.nextHE = heF
                    heF.nextHE = heB
                    heB.nextHE = he1
                    heB.triangle = T
                    T.he = heB
                Else
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then Exists = True
                End If
            Loop Until Exists

            ' Reached after the walk returns to firstHE with the last triangle found Delaunay or
            ' skipped.
            Return True        'Ready, next...

        Catch ex As Exception
            ' The exception is only logged; the caller sees False and the mesh may be partly
            ' rewired.
            ET_WriteLogEntry("Metode: " & ex.Message & ET_GetVerString(), "InsertPointInTriangle", False)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Splits the edge shared by two triangles at v, turning them into four. baseTri and WTri
    ''' are reused, and two triangles are appended to _tList. Returns the last appended triangle, or
    ''' Nothing after a logged error. Edge must have a twin.
    ''' </summary>
    Private Function SplitTriangle(ByRef Edge As clsHEdge, ByRef v As clsVertex, ByVal OldType As Integer, ByVal addVertexType As String) As clsTriangle

        Try

            Dim HE1 As clsHEdge
            Dim baseTri As clsTriangle, WTri As clsTriangle
            Dim idxT1 As Integer
            Dim idxT2 As Integer

            Dim HE1_1 As clsHEdge, HE1_2 As clsHEdge
            Dim HE2_1 As clsHEdge, HE2_2 As clsHEdge
            Dim HE3_1 As clsHEdge, HE3_2 As clsHEdge
            Dim HE4_1 As clsHEdge, HE4_2 As clsHEdge
            Dim HE5_1 As clsHEdge, HE5_2 As clsHEdge

            Dim indT1 As Integer
            ' Letters used below: HE1 runs A to B in baseTri with third vertex C, and HE2 runs B
            ' to A in WTri with third vertex D. After the split HE1 is P to B, HE2 is B to P, and
            ' HE4_1 and HE4_2 form AP.
            HE1 = Edge
            Dim HE2 As clsHEdge = HE1.twinHE
            baseTri = HE1.triangle
            WTri = HE2.triangle

            ' inDA is carried over: the new P, C, A triangle takes baseTri's value and P, A, D
            ' takes WTri's.
            idxT1 = baseTri.inDA
            idxT2 = WTri.inDA

            HE1_1 = HE1.nextHE
            HE1_2 = HE1_1.nextHE
            HE2_1 = HE2.nextHE
            HE2_2 = HE2_1.nextHE

            _vList.Add(v)           'New vertex
            ' Count is read right after the Add, so indT1 is P's 1-based number.
            indT1 = _vList.Count

            ' The triangle at Count-2 becomes P, C, A and the one at Count-1 becomes P, A, D.
            _tList.Add(New clsTriangle)
            _tList.Add(New clsTriangle)

            'Tris in A are added ad the END of the array!!
            HE3_1 = New clsHEdge(HE1.nextHE.DestinationVertex, indT1)
            HE3_2 = New clsHEdge(indT1, HE1.nextHE.DestinationVertex)
            ' HE3_1 runs C to P and closes baseTri as P, B, C together with HE1 and HE1_1. Its
            ' twin HE3_2 runs P to C in P, C, A.
            HE3_1.nextHE = HE1
            HE3_1.twinHE = HE3_2
            HE3_1.triangle = baseTri

            ' HE3_1 keeps OldType when addVertexType is CET_WP_InsertIntoLine or CET_WP_AddVertex,
            ' and gets 0 otherwise.
            If addVertexType = CET_WP_InsertIntoLine Or addVertexType = CET_WP_AddVertex Then
                HE3_1.edgeType = OldType    'Keep
            Else
                HE3_1.edgeType = 0
            End If

            ' HE4_1 runs A to P and closes P, C, A after HE3_2 and HE1_2.
            HE4_1 = New clsHEdge(HE2.DestinationVertex, indT1)
            HE4_2 = New clsHEdge(indT1, HE2.DestinationVertex)
            HE4_1.nextHE = HE3_2
            HE4_1.twinHE = HE4_2
            HE4_1.triangle = _tList(_tList.Count - 2)

            ' Each half of the split edge inherits the type of the half-edge on its side, so a
            ' constraint along AB continues along AP and PB.
            HE4_1.edgeType = HE1.edgeType

            ' HE5_1 runs D to P in P, A, D, and HE5_2 runs P to D in WTri.
            HE5_1 = New clsHEdge(HE2.nextHE.DestinationVertex, indT1)
            HE5_2 = New clsHEdge(indT1, HE2.nextHE.DestinationVertex)
            HE5_1.nextHE = HE4_2
            HE5_1.twinHE = HE5_2
            HE5_1.triangle = _tList(_tList.Count - 1)

            ' If A's he is HE2, it would end at P after the rewiring, so A takes D-to-A instead.
            ' This must run before HE2.nextHE is replaced below.
            If _vList(HE2.DestinationVertex - 1).he Is HE2 Then _vList(HE2.DestinationVertex - 1).he = HE2.nextHE.twinHE

            HE3_2.nextHE = HE1_2
            HE3_2.twinHE = HE3_1
            HE3_2.triangle = _tList(_tList.Count - 2)

            ' HE3_2 keeps OldType when addVertexType is the literal "AddToLine" or
            ' CET_WP_AddVertex, and gets 0 otherwise.
            If addVertexType = "AddToLine" Or addVertexType = CET_WP_AddVertex Then
                HE3_2.edgeType = OldType    'Keep
            Else
                HE3_2.edgeType = 0
            End If


            HE4_2.nextHE = HE2_1
            HE4_2.twinHE = HE4_1
            HE4_2.triangle = _tList(_tList.Count - 1)
            HE4_2.edgeType = HE2.edgeType

            HE5_2.nextHE = HE2_2
            HE5_2.twinHE = HE5_1
            HE5_2.triangle = WTri

            ' The old half-edges are rewired here: HE1_1 now leads into the spoke CP, HE1_2 and
            ' HE2_1 move into the new triangles, and HE2 becomes B to P inside WTri as P, D, B.
            HE1_1.nextHE = HE3_1

            HE1_2.nextHE = HE4_1
            HE1_2.triangle = _tList(_tList.Count - 2)

            HE2_1.nextHE = HE5_1
            HE2_1.triangle = _tList(_tList.Count - 1)

            HE2.DestinationVertex = indT1
            HE2.nextHE = HE5_2

            baseTri.he = HE1

            _tList.Item(_tList.Count - 2).he = HE3_2  'Last triangle
            _tList.Item(_tList.Count - 1).he = HE4_2  'New triangle

            _tList.Item(_tList.Count - 2).inDA = idxT1
            _tList.Item(_tList.Count - 1).inDA = idxT2

            WTri.he = HE5_2

            ' P's he is HE2, which ends at P; the insert walks start from its twin.
            _vList(indT1 - 1).he = HE2


            'Return last tringle...
            Return _tList.Item(_tList.Count - 1)

        Catch ex As Exception
            ' Nothing tells the caller that the split failed, after the error has been logged.
            ET_WriteLogEntry("Metode: " & ex.Message & ET_GetVerString(), "SplitTriangle", False)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Does the same four-way split of he and its twin as SplitTriangle, using the same letters A,
    ''' B, C, D and P. It also copies index values and keeps edgeList in line order. Returns the new
    ''' C-to-P half-edge in t1, and sets _lastTriangle to the new P, A, D triangle. he must have a
    ''' twin; Nothing comes back after a logged error.
    ''' </summary>
    Private Function SplitEdgeWithVertex(ByRef he As clsHEdge, ByRef v As clsVertex, ByVal edgeType As Integer, ByRef edgeList As List(Of clsHEdge)) As clsHEdge

        Try

            Dim he1 As clsHEdge, HE113 As clsHEdge, he2 As clsHEdge, he22 As clsHEdge
            Dim t1 As clsTriangle, t2 As clsTriangle
            Dim indT1 As Integer
            Dim heNew1 As clsHEdge, heNew2 As clsHEdge, heNew3 As clsHEdge
            Dim heNew4 As clsHEdge, heNew5 As clsHEdge, heNew6 As clsHEdge

            'GET the neighbour triangle
            he1 = he
            ' HE113 is C to A, he222 is A to D and he22 is D to B. They are captured before any
            ' nextHE changes.
            HE113 = he1.nextHE.nextHE
            he2 = he1.twinHE
            Dim he222 As clsHEdge = he2.nextHE
            he22 = he2.nextHE.nextHE
            t1 = he1.triangle
            t2 = he2.triangle

            'Adding new triangle in the end
            _vList.Add(v) ' New vertex...
            ' Count is read right after the Add, so indT1 is P's 1-based number.
            indT1 = _vList.Count

            _tList.Add(New clsTriangle)
            _tList.Add(New clsTriangle)

            heNew1 = New clsHEdge(he1.nextHE.DestinationVertex, indT1)
            heNew2 = New clsHEdge(indT1, he1.nextHE.DestinationVertex)
            heNew1.nextHE = he1
            heNew1.twinHE = heNew2
            heNew1.triangle = t1
            ' Only this C-to-P half-edge receives the caller's edgeType, and it goes into index.
            ' The insert walks skip any edge with a nonzero index on either side.
            heNew1.index = edgeType 'Null unless Breakline of Priline

            heNew4 = New clsHEdge(he2.DestinationVertex, indT1)
            heNew5 = New clsHEdge(indT1, he2.DestinationVertex)
            heNew4.nextHE = heNew2
            heNew4.twinHE = heNew5

            heNew4.triangle = _tList(_tList.Count - 2)

            ' A-to-P takes he1's edgeType and index. If he1 is listed, heNew4 goes just before it,
            ' because A-to-P now precedes P-to-B along the line: [X, he1, Y] becomes [X, heNew4,
            ' he1, Y].
            heNew4.edgeType = he1.edgeType
            heNew4.index = he1.index
            If edgeList.Contains(he1) Then
                'Breakline, insert before...
                Dim pos As Integer = edgeList.IndexOf(he1)
                edgeList.Insert(pos, heNew4)
            End If

            heNew3 = New clsHEdge(he2.nextHE.DestinationVertex, indT1)
            heNew6 = New clsHEdge(indT1, he2.nextHE.DestinationVertex)
            heNew3.nextHE = heNew5
            heNew3.twinHE = heNew6
            heNew3.triangle = _tList(_tList.Count - 1)

            ' A leaves he2 for D-to-A before he2 is turned to end at P below.
            If _vList(he2.DestinationVertex - 1).he Is he2 Then _vList(he2.DestinationVertex - 1).he = he2.nextHE.twinHE

            heNew2.nextHE = HE113
            heNew2.twinHE = heNew1
            heNew2.triangle = _tList(_tList.Count - 2)

            heNew5.nextHE = he222
            heNew5.twinHE = heNew4
            heNew5.triangle = _tList(_tList.Count - 1)
            ' P-to-A takes he2's edgeType and index, and is placed right after he2 (now B to P) in
            ' edgeList, following the B, P, A direction.
            heNew5.edgeType = he2.edgeType

            heNew5.index = he2.index
            If edgeList.Contains(he2) Then
                'Breakline, insert after...
                Dim pos As Integer = edgeList.IndexOf(he2)
                edgeList.Insert(pos + 1, heNew5)
            End If

            heNew6.nextHE = he22
            heNew6.twinHE = heNew3
            heNew6.triangle = t2

            ' B-to-C now leads to the spoke, closing t1 as P, B, C.
            he1.nextHE.nextHE = heNew1

            ' C-to-A and A-to-D move into the two new triangles.
            HE113.nextHE = heNew4
            HE113.triangle = _tList(_tList.Count - 2)   'Set triangle 1

            he222.nextHE = heNew3
            he222.triangle = _tList(_tList.Count - 1)  'Set triangle 2

            ' he2 becomes B to P in t2, which is now P, D, B.
            he2.DestinationVertex = indT1
            he2.nextHE = heNew6

            t1.he = he1

            _tList.Item(_tList.Count - 2).he = heNew2
            _tList.Item(_tList.Count - 1).he = heNew5

            t2.he = heNew6

            ' P's he ends at P, as the walks in the insert methods expect.
            _vList.Item(indT1 - 1).he = he2

            _lastTriangle = _tList.Item(_tList.Count - 1)

            Return heNew1

        Catch ex As Exception
            ET_WriteLogEntry("Metode: " & ex.Message & ET_GetVerString(), "SplitEdgeWithVertex", False)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Splits heIn and its twin at n through SplitTriangle with OldType 0 and CET_WP_AddVertex, so
    ''' both new spokes get edgeType 0 while the split halves keep their types. Then it runs the
    ''' same flip walk around P as InsertPointInTriangle. heIn must have a twin. Returns False on a
    ''' failed split or a logged exception.
    ''' </summary>
    Private Function InsertPointOnEdge(ByVal n As clsPoint, ByRef heIn As clsHEdge) As Boolean

        Try

            Dim v As New clsVertex(n.X, n.Y, n.Z)
            Dim Exists As Boolean
            Dim firstHE As clsHEdge
            Dim ftri As clsTriangle 'Trekant modsat    
            Dim v1 As Integer, v2 As Integer, v3 As Integer, v4 As Integer  'Knuder der ændres
            Dim ang As Double, he1 As clsHEdge
            Dim heB As clsHEdge, heC As clsHEdge
            Dim t1 As clsTriangle 'Trekant modsat
            Dim heE As clsHEdge, heF As clsHEdge

            Dim tSplit As clsTriangle = SplitTriangle(heIn, v, 0, CET_WP_AddVertex)
            If tSplit Is Nothing Then Return False
            _lastTriangle = tSplit

            Exists = False
            ' The walk starts at P-to-B in baseTri and passes P, C, A, then P, A, D, then WTri,
            ' before returning to firstHE.
            Dim tHE As clsHEdge = _vList.Item(_vList.Count - 1).he.twinHE
            firstHE = tHE

            Do
                Dim he As clsHEdge = tHE.nextHE
                If he.twinHE Is Nothing Then
                    'Border.. Go on
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then
                        Exists = True
                    End If
                    Continue Do
                End If

                ' Edges with a nonzero edgeType on either half-edge are skipped.
                If he.edgeType <> 0 Or he.twinHE.edgeType <> 0 Then
                    'Check for constraint...
                    'Never touch a constraint!!
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then
                        Exists = True
                    End If
                    Continue Do
                End If
                ' A nonzero index on either side, as set by SplitEdgeWithVertex, also blocks the
                ' flip.
                If he.index <> 0 Or he.twinHE.index <> 0 Then
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then
                        Exists = True
                    End If
                    Continue Do
                End If

                ftri = tHE.triangle
                ' Here tHE is P to A and he is A to B, so v1 is A, v2 is B, v3 is P and v4 is the
                ' vertex Q across he.
                v1 = he.nextHE.nextHE.DestinationVertex
                v2 = he.DestinationVertex '(vertex i spørgsmålet)
                v3 = he.nextHE.DestinationVertex
                he1 = he.twinHE
                t1 = he1.triangle
                v4 = he.twinHE.nextHE.DestinationVertex

                ' A negative InCirclePrecise result turns AB into PQ.
                ang = InCirclePrecise(_vList(v1 - 1), _vList(v2 - 1), _
                         _vList(v3 - 1), _vList(v4 - 1))

                'Tjek om der er "Deluanay"
                If ang < 0 Then 'Flip Edge
                    ' heC is tHE itself, since he was reached as tHE.nextHE.
                    heB = he.nextHE 'HE1 - 1:1 i Tingle A
                    heC = heB.nextHE 'HE1 - 1:2
                    heE = he1.nextHE 'HE2 - 1:1
                    heF = heE.nextHE 'HE2 - 1:2

                    ' A and B leave he1 and he while both still end at them.
                    If _vList(he.DestinationVertex - 1).he Is he Then _vList(he.DestinationVertex - 1).he = he.nextHE.twinHE
                    If _vList(he1.DestinationVertex - 1).he Is he1 Then _vList(he1.DestinationVertex - 1).he = he1.nextHE.twinHE

                    ' he becomes Q to P after tHE and heE, so the next pass tests the new opposite
                    ' edge A to Q in place.
                    he.DestinationVertex = v3
                    he.nextHE = heC
                    heC.nextHE = heE
                    heE.nextHE = he
                    heE.triangle = ftri
                    ftri.he = he

                    ' he1 becomes P to Q in t1 as P, Q, B.
                    he1.DestinationVertex = v4
                    he1.nextHE = heF
                    heF.nextHE = heB
                    heB.nextHE = he1
                    heB.triangle = t1
                    t1.he = heB

                Else 'gå videre med den næste trekant
                    ' Advances to the next triangle around P.
                    tHE = he.nextHE.twinHE
                    If tHE Is firstHE Then
                        Exists = True
                    End If

                End If
            Loop Until Exists

            Return True

        Catch ex As Exception
            ET_WriteLogEntry("Metode: " & ex.Message & ET_GetVerString(), "InsertPointOnEdge", False)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Takes three edges, each with a direction given by two points from heList or, when that entry
    ''' is Nothing, from breakList under the edge's midpoint key. When two directions are nearly
    ''' opposite, it returns the intersection from SegmentIntersection and consumes one point from
    ''' each of those two lists. Returns Nothing when either list count is not 3, a list lacks
    ''' points, a key is missing, no pair matches, or any exception occurs; exceptions are not
    ''' logged.
    ''' </summary>
    Private Function FindSmoothingPoint(ByRef edgeList As List(Of clsHEdge), ByRef heList As List(Of List(Of clsPoint)), ByRef breakList As Dictionary(Of String, List(Of clsPoint))) As clsPoint

        Try

            Dim angle1 As Double, angle2 As Double, angle3 As Double
            Dim Key1 As String = String.Empty, Key2 As String = String.Empty, key3 As String = String.Empty
            Dim x11 As clsPoint = Nothing, x12 As clsPoint = Nothing
            Dim x21 As clsPoint = Nothing, x22 As clsPoint = Nothing
            Dim x31 As clsPoint = Nothing, x32 As clsPoint = Nothing
            Dim l1InX As Boolean, l2InX As Boolean, l3InX As Boolean
            Dim lst1 As List(Of clsPoint), lst2 As List(Of clsPoint), lst3 As List(Of clsPoint)
            ' The tolerance is 5 degrees, about 0.0873 radians.
            Dim maxAng As Double = Pi / 180 * 5 'Max 5 deg error...

            If edgeList.Count <> 3 Or heList.Count <> 3 Then Return Nothing

            If (heList(0) Is Nothing) Then
                Dim x As Double = ((_vList(edgeList(0).DestinationVertex - 1).x + _vList(edgeList(0).twinHE.DestinationVertex - 1).x) / 2)
                Dim y As Double = ((_vList(edgeList(0).DestinationVertex - 1).y + _vList(edgeList(0).twinHE.DestinationVertex - 1).y) / 2)
                Key1 = x.ToString("0.000") & "." & y.ToString("0.000")
                If breakList.ContainsKey(Key1) Then
                    lst1 = breakList.Item(Key1)
                    ' For a breakList entry, the last point is the start and the one before it
                    ' gives the direction, so the list needs at least two points.
                    x11 = lst1.Item(lst1.Count - 1)
                    x12 = lst1.Item(lst1.Count - 2)
                    l1InX = False
                Else
                    Return Nothing
                End If

            ElseIf heList(0).Count > 1 Then
                ' For a heList entry, the first point is the start and the second gives the
                ' direction.
                lst1 = heList.Item(0)
                x11 = lst1.Item(0)
                x12 = lst1.Item(1)
                l1InX = True
            Else 'Nothing there...
                Return Nothing
            End If

            ' Atan2 lies in (-π, π], so negative results are shifted into [0, 2π). A direction of
            ' (-1, -1) gives -3π/4, which is stored as 5π/4.
            angle1 = Math.Atan2(x12.Y - x11.Y, x12.X - x11.X)
            If angle1 < 0 Then angle1 += (2 * Pi)
            If (heList(1) Is Nothing) Then
                Dim x As Double = ((_vList(edgeList(1).DestinationVertex - 1).x + _vList(edgeList(1).twinHE.DestinationVertex - 1).x) / 2)
                Dim y As Double = ((_vList(edgeList(1).DestinationVertex - 1).y + _vList(edgeList(1).twinHE.DestinationVertex - 1).y) / 2)
                Key2 = x.ToString("0.000") & "." & y.ToString("0.000")
                If breakList.ContainsKey(Key2) Then
                    lst2 = breakList.Item(Key2)
                    x21 = lst2.Item(lst2.Count - 1)
                    x22 = lst2.Item(lst2.Count - 2)
                    l2InX = False
                Else
                    Return Nothing
                End If

            ElseIf heList(1).Count > 1 Then
                lst2 = heList.Item(1)
                x21 = lst2.Item(0)
                x22 = lst2.Item(1)
                l2InX = True
            Else 'Nothing there...
                Return Nothing
            End If

            angle2 = Math.Atan2(x22.Y - x21.Y, x22.X - x21.X)
            If angle2 < 0 Then
                angle2 += (2 * Pi)
            End If

            If (heList(2) Is Nothing) Then
                Dim x As Double = ((_vList(edgeList(2).DestinationVertex - 1).x + _vList(edgeList(2).twinHE.DestinationVertex - 1).x) / 2)
                Dim y As Double = ((_vList(edgeList(2).DestinationVertex - 1).y + _vList(edgeList(2).twinHE.DestinationVertex - 1).y) / 2)
                key3 = x.ToString("0.000") & "." & y.ToString("0.000")

                If breakList.ContainsKey(key3) Then
                    lst3 = breakList.Item(key3)
                    x31 = lst3.Item(lst3.Count - 1)
                    x32 = lst3.Item(lst3.Count - 2)
                    l3InX = False
                Else
                    Return Nothing
                End If

            ElseIf heList(2).Count > 1 Then
                lst3 = heList.Item(2)
                x31 = lst3.Item(0)
                x32 = lst3.Item(1)
                l3InX = True
            Else 'Nothing there...
                Return Nothing
            End If

            angle3 = Math.Atan2(x32.Y - x31.Y, x32.X - x31.X)
            If angle3 < 0 Then
                angle3 += (2 * Pi)
            End If

            'V-shape..
            If (Math.Abs(Math.Abs(angle1 - angle2) - Pi) < maxAng) Then 'Join to point 1 and 2
                ' The second points of the two opposite lists are passed with the third list's two
                ' points.
                Dim n As clsPoint = SegmentIntersection(x12, x22, x32, x31)
                ' A list of the matched pair drops its start point only when it holds more than
                ' two points. heList sources lose their first item and breakList sources their
                ' last, and the list is stored back in the same slot or under the same key.
                If lst1.Count > 2 Then
                    If l1InX Then
                        lst1.RemoveAt(0)
                        heList(0) = lst1
                    Else
                        lst1.RemoveAt(lst1.Count - 1)
                        breakList.Remove(Key1)
                        breakList.Add(Key1, lst1)
                    End If
                End If
                If lst2.Count > 2 Then
                    If l2InX Then
                        lst2.RemoveAt(0)
                        heList(1) = lst2
                    Else
                        lst2.RemoveAt(lst2.Count - 1)
                        breakList.Remove(Key2)
                        breakList.Add(Key2, lst2)
                    End If
                End If

                Return n

                'Part of polygon
            ElseIf (Math.Abs(Math.Abs(angle2 - angle3) - Pi) < maxAng) Then
                ' Same as the 1-2 case, with lists 2 and 3 opposite and list 1 supplying the other
                ' pair of points.
                Dim n As clsPoint = SegmentIntersection(x22, x32, x12, x11)
                If lst2.Count > 2 Then
                    If l2InX Then
                        lst2.RemoveAt(0)
                        heList(1) = lst2
                    Else
                        lst2.RemoveAt(lst2.Count - 1)
                        breakList.Remove(Key2)
                        breakList.Add(Key2, lst2)
                    End If
                End If
                If lst3.Count > 2 Then
                    If l3InX Then
                        lst3.RemoveAt(0)
                        heList(2) = lst3
                    Else
                        lst3.RemoveAt(lst3.Count - 1)
                        breakList.Remove(key3)
                        breakList.Add(key3, lst3)
                    End If
                End If
                Return n
            ElseIf (Math.Abs(Math.Abs(angle3 - angle1) - Pi) < maxAng) Then
                ' Same again for lists 3 and 1, with list 2 supplying the other pair.
                Dim n As clsPoint = SegmentIntersection(x32, x12, x22, x21)
                If lst1.Count > 2 Then
                    If l1InX Then
                        lst1.RemoveAt(0)
                        heList(0) = lst1
                    Else
                        lst1.RemoveAt(lst1.Count - 1)
                        breakList.Remove(Key1)
                        breakList.Add(Key1, lst1)
                    End If
                End If
                If lst3.Count > 2 Then
                    If l3InX Then
                        lst3.RemoveAt(0)
                        heList(2) = lst3
                    Else
                        lst3.RemoveAt(lst3.Count - 1)
                        breakList.Remove(key3)
                        breakList.Add(key3, lst3)
                    End If
                End If
                Return n
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any failure, such as a list with fewer than two points, yields Nothing.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Chooses among three candidates: the midpoint of he, he's destination vertex, and the
    ''' midpoint of he.nextHE. It takes the one whose direction from bList(0) differs least, by
    ''' AngleDifference, from the direction running from bList(1) to bList(0). bList needs at least
    ''' two points, and he and he.nextHE need twins. Nothing comes back on an exception.
    ''' </summary>
    Private Function PickClosestPoint(ByRef he As clsHEdge, ByRef bList As List(Of clsPoint)) As clsPoint

        Try

            ' Only X and Y are assigned below; Z stays as constructed.
            Dim cPoint As New clsPoint(0, 0, 0)
            Dim ang1 As Double, ang2 As Double, ang3 As Double, angL2 As Double
            Dim pt As clsPoint, dAng2 As Double, dAng3 As Double


            Dim cx1 As Double = ((_vList(he.DestinationVertex - 1).x + _vList(he.twinHE.DestinationVertex - 1).x) / 2.0)
            Dim cy1 As Double = ((_vList(he.DestinationVertex - 1).y + _vList(he.twinHE.DestinationVertex - 1).y) / 2.0)
            Dim a1x As Double = _vList(he.DestinationVertex - 1).x
            Dim a1y As Double = _vList(he.DestinationVertex - 1).y
            Dim a2x As Double = ((_vList(he.nextHE.DestinationVertex - 1).x + _vList(he.nextHE.twinHE.DestinationVertex - 1).x) / 2.0)
            Dim a2y As Double = ((_vList(he.nextHE.DestinationVertex - 1).y + _vList(he.nextHE.twinHE.DestinationVertex - 1).y) / 2.0)
            Dim bx1 As Double
            Dim by1 As Double

            pt = bList.Item(0)
            ang1 = Math.Atan2(cy1 - pt.Y, cx1 - pt.X)
            If ang1 < 0 Then ang1 += (2 * Pi)

            ang2 = Math.Atan2(a1y - pt.Y, a1x - pt.X)
            If ang2 < 0 Then ang2 += (2 * Pi)

            ang3 = Math.Atan2(a2y - pt.Y, a2x - pt.X)
            If ang3 < 0 Then ang3 += (2 * Pi)

            bx1 = bList.Item(1).X
            by1 = bList.Item(1).Y

            ' This is the line continued past its first point. With bList(0) at (0, 0) and
            ' bList(1) at (-1, 0), angL2 is 0, so candidates toward +X have the smallest
            ' difference.
            angL2 = Math.Atan2(pt.Y - by1, pt.X - bx1)
            If angL2 < 0 Then angL2 += (2 * Pi)

            ' dAng2 belongs to the midpoint of he (ang1) and dAng3 to the destination vertex
            ' (ang2).
            dAng2 = AngleDifference(angL2, ang1)
            dAng3 = AngleDifference(angL2, ang2)

            ' Two comparisons find the smallest of the three differences. On a tie the midpoint of
            ' he beats the vertex, and the midpoint of he.nextHE wins only when strictly smaller.
            If dAng3 < dAng2 Then
                Dim dAng4 As Double = AngleDifference(angL2, ang3)
                If dAng4 < dAng3 Then
                    cPoint.X = a2x
                    cPoint.Y = a2y
                Else
                    cPoint.X = a1x
                    cPoint.Y = a1y
                End If
            Else
                Dim dAng4 As Double = AngleDifference(angL2, ang3)
                If dAng4 < dAng2 Then
                    cPoint.X = a2x
                    cPoint.Y = a2y
                Else
                    cPoint.X = cx1
                    cPoint.Y = cy1
                End If
            End If

            Return cPoint

        Catch ex As Exception
            Return Nothing
        End Try

    End Function



End Class
