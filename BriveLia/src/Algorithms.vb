''' <summary>
''' Geometry helpers for a planar point structure: an orientation test and arc densification.
''' orientation turns three points into two consecutive edge vectors and passes them to detSign.
''' detSign settles the sign of their 2×2 determinant through comparisons, swaps and remainder
''' steps, without forming the two products. addArcPoints appends interpolated points along a
''' circular arc to a caller-owned list and reports how many it added. The functions keep no shared
''' state; orientation is the only one that calls another member.
''' </summary>
Public Module Algorithms
    ''' <summary>
    ''' Returns +1 when q lies left of the directed line p1→p2 (y pointing up), -1 when right and 0
    ''' when collinear. Example: p1=(0,0), p2=(1,0), q=(1,1) give vectors (1,0) and (0,1), and
    ''' detSign returns +1.
    ''' </summary>
    Public Function orientation(ByRef p1 As clsTopPnt, ByRef p2 As clsTopPnt, ByRef q As clsTopPnt) As Integer
        ' Any exception, such as a Nothing point, skips the assignment and leaves the default
        ' result 0, the same value as for collinear points.
        Try
            ' Using p2→q instead of p1→q gives the same determinant, because the cross product of
            ' p2-p1 with itself is zero.
            Dim a1 As Double = p2.x - p1.x
            Dim b1 As Double = p2.y - p1.y
            Dim a2 As Double = q.x - p2.x
            Dim b2 As Double = q.y - p2.y
            '参见：Algorithms in C++ 3rd Edition,P328;detSing函数详见P326
            orientation = detSign(a1, b1, a2, b2)
        Catch ex As Exception
        End Try
    End Function

    '=== 代码转自Algorithms in C++ 3rd edition, P326
    '//// Return the sign of the determinant of 行列式
    '//// |x1 y1|
    '//// |x2 y2|
    Public Function detSign(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Integer
        Dim swap As Long
        swap = 0
        ' Accumulates the effect of row swaps and negations; each return multiplies its local
        ' verdict by it, so the result refers to the original arguments.
        Dim sign As Integer = 1

        ' With x1 or y2 zero the determinant is just -y1*x2, so its sign follows the signs of y1
        ' and x2, and it is 0 if either of those is also zero.
        If x1 = 0.0 Or y2 = 0.0 Then
            '如果一个坐标轴为0，则重新选择相应的坐标轴
            If y1 = 0.0 Or x2 = 0.0 Then
                Return 0
            Else
                If y1 > 0.0 Then
                    If x2 > 0.0 Then
                        Return sign * -1
                    Else
                        Return sign
                    End If
                Else
                    If x2 > 0.0 Then
                        Return sign
                    Else
                        Return sign * -1
                    End If
                End If
            End If
        End If

        ' Here x1 and y2 are nonzero, and with y1 or x2 zero the determinant is x1*y2.
        If y1 = 0.0 Or x2 = 0.0 Then
            If y2 > 0.0 Then
                If x1 > 0.0 Then
                    Return sign
                Else
                    Return sign * -1
                End If
            Else
                If x1 > 0.0 Then
                    Return sign * -1
                Else
                    Return sign
                End If
            End If
        End If

        ' Every entry is nonzero from here on. This block makes 0 < y1 <= y2. Swapping the rows or
        ' negating one row flips the determinant, so sign flips too; negating both rows, or
        ' swapping plus one negation, changes neither.
        If 0.0 < y1 Then 'first quadrant
            If 0.0 < y2 Then 'first quadrant 1
                If Not (y1 <= y2) Then
                    sign = sign * -1
                    Dim tmpGold As Double
                    tmpGold = x1
                    x1 = x2 : x2 = tmpGold
                    tmpGold = y1
                    y1 = y2 : y2 = tmpGold
                End If
            Else 'first quadrant 4
                If y1 <= y2 * -1 Then
                    sign = sign * -1
                    x2 = x2 * -1
                    y2 = y2 * -1
                Else
                    Dim tmpGold As Double
                    tmpGold = x1
                    x1 = x2 * -1 : x2 = tmpGold
                    tmpGold = y1
                    y1 = y2 * -1 : y2 = tmpGold
                End If
            End If
        Else 'The third and fourth quadrant
            If 0.0 < y2 Then 'fourth quadrant 1
                If y1 * -1 <= y2 Then
                    sign = sign * -1
                    x1 = x1 * -1
                    y1 = y1 * -1
                Else
                    Dim tmpGold As Double
                    tmpGold = x1 * -1
                    x1 = x2 : x2 = tmpGold
                    tmpGold = y1 * -1
                    y1 = y2 : y2 = tmpGold
                End If
            Else 'third quadrant 4
                If y1 >= y2 Then
                    x1 = x1 * -1
                    y1 = y1 * -1
                    x2 = x2 * -1
                    y2 = y2 * -1
                Else
                    sign = sign * -1
                    Dim tmpGold As Double
                    tmpGold = x1 * -1 : x1 = x2 * -1 : x2 = tmpGold
                    tmpGold = y1 * -1 : y1 = y2 * -1 : y2 = tmpGold
                End If
            End If
        End If

        '/// on x-axis
        If 0.0 < x1 Then 'first quadrant 2
            ' Now 0 < y1 <= y2, so x1 > x2 > 0 gives x1*y2 > x2*y1, a positive determinant; x1 <=
            ' x2 falls through to the loop.
            If 0.0 < x2 Then 'first quadrant 1
                If Not (x1 <= x2) Then '==20081013
                    Return sign
                End If
            Else 'first quadrant 2
                ' x1 > 0 and x2 < 0 make both terms of x1*y2 - y1*x2 push the value positive.
                Return sign
            End If
        Else 'The third and fourth quadrant
            If 0.0 < x2 Then 'fourth quadrant 1
                ' x1 < 0 and x2 > 0 make both terms push the value negative.
                Return sign * -1
            Else 'third quadrant 3
                ' Both x negative: if |x1| <= |x2|, negating the x column flips the determinant
                ' and leaves 0 < x1 <= x2 for the loop; otherwise |x1|*y2 > |x2|*y1 and the
                ' determinant is negative.
                If x1 >= x2 Then
                    sign = sign * -1
                    x1 = x1 * -1
                    x2 = x2 * -1
                Else
                    Return sign * -1
                End If
            End If
        End If

        ' Enters with 0 < x1 <= x2 and 0 < y1 <= y2. Each half subtracts k copies of one row from
        ' the other, which keeps the determinant, then either decides or replaces the reduced row
        ' by its difference from the other and flips sign. Example (2,3),(3,5), determinant 1: k=1
        ' gives row 2 (1,2); neither test decides, so row 2 becomes (1,1) and sign is -1; k=2
        ' gives row 1 (0,1); 1 > 0 and 1 < 2 return -sign, which is 1.
        Do
            swap = swap + 1
            '/// common tangent, either k1 or k2 (%4) should be 1
            Dim k As Double
            k = System.Math.Floor(x2 / x1)
            x2 = x2 - k * x1
            y2 = y2 - k * y1
            '/// common tangent
            If y2 < 0.0 Then
                ' y2 < 0 with x2 >= 0 makes x1*y2 negative and y1*x2 non-negative.
                Return sign * -1
            End If

            ' y2 > y1 together with x1 > x2 gives x1*y2 > y1*x2.
            If y2 > y1 Then
                Return sign
            Else
                ' If x1 > 2*x2 and 2*y2 > y1, then x1*y2 > 2*x2*y2 >= x2*y1; the mirrored pair x1
                ' <= 2*x2 and y1 > 2*y2 gives a negative determinant.
                If x1 > x2 + x2 Then ' % 2
                    If y1 < y2 + y2 Then ' % 2
                        Return sign
                    End If
                Else
                    If y1 > y2 + y2 Then
                        Return sign * -1
                    Else
                        ' Row 2 becomes row 1 minus row 2, which negates the determinant and keeps
                        ' both coordinates non-negative and no larger than before.
                        x2 = x1 - x2
                        y2 = y1 - y2
                        sign = sign * -1
                    End If
                End If
            End If

            ' A zero second row gives determinant 0; with only y2 zero it is -y1*x2, which is
            ' negative here.
            If y2 = 0.0 Then ' % 2
                If x2 = 0.0 Then ' % 2
                    Return 0
                Else
                    Return sign * -1
                End If
            End If

            ' With x2 zero only x1*y2 remains, which is positive.
            If x2 = 0.0 Then ' % 2
                Return sign
            End If

            ' The second half mirrors the first with the rows' roles exchanged, so each verdict
            ' carries the opposite sign.
            k = System.Math.Floor(x1 / x2)
            x1 = x1 - k * x2
            y1 = y1 - k * y2
            '/// common tangent
            If y1 < 0.0 Then ' % 2
                Return sign
            Else
                If y2 < y1 Then ' % 2
                    Return sign * -1
                Else
                    If x2 > x1 + x1 Then
                        If y2 < y1 + y1 Then ' % 2
                            Return sign * -1
                        End If
                    Else
                        If y2 > y1 + y1 Then
                            Return sign
                        Else
                            x1 = x2 - x1
                            y1 = y2 - y1
                            sign = sign * -1
                        End If
                    End If
                End If
            End If

            ' The same zero tests for row 1: with y1 zero the determinant is x1*y2, and with x1
            ' zero it is -y1*x2.
            If y1 = 0.0 Then
                If x1 = 0.0 Then ' % 2
                    Return 0
                Else
                    Return sign
                End If
            End If

            If x1 = 0.0 Then ' % 2
                Return sign * -1
            End If
        Loop
    End Function

    ''' <summary>
    ''' Appends points on the circle about cenPnt between the angles of startPnt and endPnt and
    ''' returns how many it added. The radius comes from startPnt alone, and endPnt supplies only
    ''' its angle. A cenPnt.pType of 1 walks by increasing angle and 2 by decreasing angle.
    ''' bEdgeDirection picks which end the listing starts from. Any other pType adds nothing and
    ''' returns 0.
    ''' </summary>
    Public Function addArcPoints(ByRef ringPointList As List(Of clsTopPnt), ByRef cenPnt As clsTopPnt, _
                                 ByRef startPnt As clsTopPnt, ByRef endPnt As clsTopPnt, _
                                 ByVal bEdgeDirection As Boolean) As Integer
        Dim pi As Double = 4 * Math.Atan(1)
        Dim pntCount As Integer = 0
        ' Angular step of 0.02 radians, so neighbouring points lie 0.02*rArc apart along the arc.
        Dim arcPntOffset As Double = 0.01 * 2
        Try
            Dim tmpX As Double = cenPnt.x - startPnt.x
            Dim tmpY As Double = cenPnt.y - startPnt.y
            Dim rArc As Double = Math.Sqrt(tmpX * tmpX + tmpY * tmpY)
            Dim sita0, rsita0, rsita As Double
            Dim arcPntNum As Integer
            Dim arcPntX, arcPntY As Double

            '=== 20090516 updated the handle of the boundary between File and NoFile
            If bEdgeDirection = True Then
                If cenPnt.pType = 1 Then
                    '=== Circle interpolation, clock-wise, interior boundary
                    sita0 = System.Math.Atan2(startPnt.y - cenPnt.y, startPnt.x - cenPnt.x)
                    rsita0 = System.Math.Atan2(endPnt.y - cenPnt.y, endPnt.x - cenPnt.x)
                    ' Lifting the end angle by 2π keeps the span in (0, 2π]; equal start and end
                    ' angles therefore give a full turn of 314 steps.
                    If rsita0 <= sita0 Then
                        rsita0 = rsita0 + 2 * pi
                    End If
                    ' Example: a quarter turn of about 1.5708 rad is 78.54 steps, floored to 78,
                    ' and the loop adds 76 points.
                    arcPntNum = CInt(Math.Floor((rsita0 - sita0) / arcPntOffset))
                    '=== Make up vertices on the arc, clock-wise
                    For i As Integer = 1 To arcPntNum - 2
                        rsita = sita0 + i * arcPntOffset
                        arcPntX = cenPnt.x + rArc * Math.Cos(rsita)
                        arcPntY = cenPnt.y + rArc * Math.Sin(rsita)
                        ringPointList.Add(New clsTopPnt(arcPntX, arcPntY, 0))
                        pntCount = pntCount + 1
                    Next
                Else
                    If cenPnt.pType = 2 Then
                        '=== Circle interpolation, anti-clock-wise, exterior, or file-nofile boundary lines
                        sita0 = System.Math.Atan2(startPnt.y - cenPnt.y, startPnt.x - cenPnt.x)
                        rsita0 = System.Math.Atan2(endPnt.y - cenPnt.y, endPnt.x - cenPnt.x)
                        ' Mirror of the pType 1 case: here the start angle is lifted, so the
                        ' angles fall from the start toward the end.
                        If sita0 <= rsita0 Then
                            sita0 = sita0 + 2 * pi
                        End If
                        arcPntNum = CInt(Math.Floor((sita0 - rsita0) / arcPntOffset))
                        '=== anti-clock-wise
                        For i As Integer = 1 To arcPntNum - 2
                            rsita = sita0 - i * arcPntOffset
                            arcPntX = cenPnt.x + rArc * Math.Cos(rsita)
                            arcPntY = cenPnt.y + rArc * Math.Sin(rsita)
                            ringPointList.Add(New clsTopPnt(arcPntX, arcPntY, 0))
                            pntCount = pntCount + 1
                        Next
                    End If
                End If
            Else
                '=== Add file-nofile boundary points
                If cenPnt.pType = 1 Then
                    '=== Circle interpolation, clock-wise, interior boundary
                    sita0 = System.Math.Atan2(startPnt.y - cenPnt.y, startPnt.x - cenPnt.x)
                    ' With bEdgeDirection False the spans are computed as above, but the walk
                    ' begins at the end angle, so the ring receives the arc from endPnt back
                    ' toward startPnt.
                    rsita0 = System.Math.Atan2(endPnt.y - cenPnt.y, endPnt.x - cenPnt.x)
                    If rsita0 <= sita0 Then
                        rsita0 = rsita0 + 2 * pi
                    End If
                    arcPntNum = CInt(Math.Floor((rsita0 - sita0) / arcPntOffset))
                    '=== Make up vertices on the arc, clock-wise
                    For i As Integer = 1 To arcPntNum - 2
                        rsita = rsita0 - i * arcPntOffset
                        arcPntX = cenPnt.x + rArc * Math.Cos(rsita)
                        arcPntY = cenPnt.y + rArc * Math.Sin(rsita)
                        ringPointList.Add(New clsTopPnt(arcPntX, arcPntY, 0))
                        pntCount = pntCount + 1
                    Next
                Else
                    If cenPnt.pType = 2 Then
                        '=== Circle interpolation, anti-clock-wise, exterior, or file-nofile boundary lines
                        sita0 = System.Math.Atan2(startPnt.y - cenPnt.y, startPnt.x - cenPnt.x)
                        rsita0 = System.Math.Atan2(endPnt.y - cenPnt.y, endPnt.x - cenPnt.x)
                        If sita0 <= rsita0 Then
                            sita0 = sita0 + 2 * pi
                        End If
                        arcPntNum = CInt(Math.Floor((sita0 - rsita0) / arcPntOffset))
                        '=== anti-clock-wise
                        For i As Integer = 1 To arcPntNum - 2
                            ' Walks upward from the end angle toward the lifted start angle.
                            rsita = rsita0 + i * arcPntOffset
                            arcPntX = cenPnt.x + rArc * Math.Cos(rsita)
                            arcPntY = cenPnt.y + rArc * Math.Sin(rsita)
                            ringPointList.Add(New clsTopPnt(arcPntX, arcPntY, 0))
                            pntCount = pntCount + 1
                        Next
                    End If
                End If
            End If
            addArcPoints = pntCount
        Catch ex As Exception
            ' Any exception returns 0, though points already appended stay in ringPointList.
            addArcPoints = 0
        End Try
    End Function
End Module
