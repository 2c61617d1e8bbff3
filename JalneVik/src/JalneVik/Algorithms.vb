' Provides two plane-geometry helpers: a sign test for the determinant of two 2D vectors, and a
' routine that fills a point list along a circular arc. orientation turns three points into two
' edge vectors and passes them to detSign. detSign never multiplies coordinates; it reduces the
' vectors with gcd-like steps until the sign can be read off. addArcPoints works on its own: it
' appends to a list the caller owns and reports how many points it added.
Namespace JalneVik
Public Module Algorithms
#Region "Orientation"
    ''' <summary>
    ''' Returns the sign of the cross product of edge p1-&gt;p2 with edge p2-&gt;q: 1 when q turns
    ''' left (counterclockwise) from direction p1-&gt;p2, -1 for a right turn, 0 when collinear. For
    ''' example, p1=(0,0), p2=(1,0), q=(1,1) give vectors (1,0) and (0,1), determinant 1, result 1.
    ''' </summary>
    Public Function orientation(ByRef p1 As clsTopPnt, ByRef p2 As clsTopPnt, ByRef q As clsTopPnt) As Integer
        Dim sign As Integer
        Dim a, b, c, d As Double
        Try
            a = p2.X - p1.X
            b = p2.Y - p1.Y
            c = q.X - p2.X
            d = q.Y - p2.Y
            sign = detSign(a, b, c, d)
        Catch ex As Exception

        End Try
        ' If reading any point throws, the exception is swallowed and sign keeps its default 0, so
        ' the failure reads the same as collinear points.
        Return sign
    End Function
    ''' <summary>
    ''' Returns the sign of x1*y2 - y1*x2 as 1, -1 or 0; qRes carries the sign flips caused by the
    ''' swaps, negations and subtractions made along the way.
    ''' </summary>
    Public Function detSign(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Integer
        '  this procedure checks whether the determinant of the two
        '  vectors (x1,y1) and (x2,y2) is positive, negative, or 0.
        '  instead of multiplying the coordinates, the vectors are
        '  reduced step by step, as in Euclid's gcd algorithm, until
        '  the sign of the determinant can be read off directly.
        '
        Dim qRes As Integer = 1
        Dim count As Long = 0
        Dim q, temp As Double

        '  one of the products x1*y2 is 0: the sign is decided by y1*x2
        If 0.0 = x1 OrElse 0.0 = y2 Then
            ' Both products are zero, so the result is 0; otherwise det = -y1*x2, and y1 and x2
            ' with the same sign give -1.
            If 0.0 = y1 OrElse 0.0 = x2 Then
                detSign = 0
            ElseIf 0.0 < y1 Then
                If 0.0 < x2 Then
                    detSign = -qRes
                Else
                    detSign = qRes
                End If
            ElseIf 0.0 < x2 Then
                detSign = qRes
            Else
                detSign = -qRes
            End If
            Exit Function
        End If

        '  the product y1*x2 is 0: the sign is decided by x1*y2
        If 0.0 = y1 OrElse 0.0 = x2 Then
            ' Here det = x1*y2, which is positive exactly when x1 and y2 share a sign.
            If 0.0 < y2 Then
                If 0.0 < x1 Then
                    detSign = qRes
                Else
                    detSign = -qRes
                End If
            ElseIf 0.0 < x1 Then
                detSign = -qRes
            Else
                detSign = qRes
            End If
            Exit Function
        End If

        '  bring both vectors into the upper half plane with
        '  0 < y1 <= y2, keeping track of the sign in qRes
        If 0.0 < y1 Then
            If 0.0 < y2 Then
                ' Swapping the two vectors negates the determinant, so qRes is negated with it.
                If y1 > y2 Then
                    '   (x1,y1) <-> (x2,y2)
                    qRes = -qRes
                    temp = x1
                    x1 = x2
                    x2 = temp
                    temp = y1
                    y1 = y2
                    y2 = temp
                End If
            ElseIf y1 <= -y2 Then
                qRes = -qRes
                x2 = -x2
                y2 = -y2
            Else
                temp = x1
                x1 = -x2
                x2 = temp
                temp = y1
                y1 = -y2
                y2 = temp
            End If
        Else
            ' Mirror cases for a negative y1, chosen so that afterwards 0 < y1 <= y2; negating
            ' both vectors leaves the determinant unchanged, so qRes stays.
            If 0.0 < y2 Then
                If -y1 <= y2 Then
                    qRes = -qRes
                    x1 = -x1
                    y1 = -y1
                Else
                    temp = -x1
                    x1 = x2
                    x2 = temp
                    temp = -y1
                    y1 = y2
                    y2 = temp
                End If
            ElseIf y1 >= y2 Then
                x1 = -x1
                y1 = -y1
                x2 = -x2
                y2 = -y2
            Else
                qRes = -qRes
                temp = -x1
                x1 = -x2
                x2 = temp
                temp = -y1
                y1 = -y2
                y2 = temp
            End If
        End If

        ' With 0 < y1 <= y2, the x signs often settle it. If x1 > x2 > 0 or x1 > 0 > x2, then
        ' x1*y2 > x2*y1 and the result is qRes; x1 < 0 < x2 gives -qRes. Two negative x values
        ' with x1 >= x2 are mirrored, which flips the sign; x1 < x2 < 0 makes the determinant
        ' negative.
        If 0.0 < x1 Then
            If 0.0 < x2 Then
                If x1 > x2 Then
                    detSign = qRes
                    Exit Function
                End If
            Else
                detSign = qRes
                Exit Function
            End If
        ElseIf 0.0 < x2 Then
            detSign = -qRes
            Exit Function
        ElseIf x1 >= x2 Then
            qRes = -qRes
            x1 = -x1
            x2 = -x2
        Else
            detSign = -qRes
            Exit Function
        End If

        '  we now proceed with generic steps of Euclid's gcd algorithm.
        Do While True
            ' On entry to the loop 0 < x1 <= x2 and 0 < y1 <= y2, and the answer is qRes times the
            ' sign of x1*y2 - y1*x2.
            count = count + 1
            ' Subtracting q copies of vector 1 from vector 2 leaves the determinant unchanged and
            ' puts x2 in [0, x1). For example, detSign(2,3,5,7): q = 2 gives x2 = 1, y2 = 1. Then
            ' x1 = 2 is not greater than 2*x2 = 2, but y1 = 3 > 2*y2 = 2, so the result is -1,
            ' matching 14 - 15.
            q = Math.Floor(x2 / x1)
            x2 = x2 - q * x1
            y2 = y2 - q * y1
            ' With 0 <= x2 < x1 and y1 > 0, a negative y2 forces a negative determinant and y2 >
            ' y1 forces a positive one.
            If 0.0 > y2 Then
                '   ********************************
                detSign = -qRes
                Exit Function
                '   ********************************
            ElseIf y2 > y1 Then
                '   ********************************
                detSign = qRes
                Exit Function
                '   ********************************
            ElseIf x1 > x2 + x2 Then
                If y1 < y2 + y2 Then
                    '   ********************************
                    detSign = qRes
                    Exit Function
                    '   ********************************
                End If
            ElseIf y1 > y2 + y2 Then
                '   ********************************
                detSign = -qRes
                Exit Function
                '   ********************************
            Else
                ' Otherwise vector 2 becomes vector 1 minus vector 2, which negates the
                ' determinant (so qRes flips). Either way x2 ends at most x1/2, so the values
                ' shrink steadily.
                x2 = x1 - x2
                y2 = y1 - y2
                qRes = -qRes
            End If

            ' A zero y2 leaves det = -x2*y1, which is negative unless x2 is also zero; a zero x2
            ' leaves det = x1*y2, which is positive.
            If 0.0 = y2 Then
                If 0.0 = x2 Then
                    '   ********************************
                    detSign = 0
                Else
                    detSign = -qRes
                    '   ********************************
                End If
                Exit Function
            ElseIf 0.0 = x2 Then
                '   ********************************
                detSign = qRes
                Exit Function
                '   ********************************
            End If
            ' The same step with the roles of the vectors exchanged, so each outcome has the
            ' opposite sign from the matching branch above.
            q = Math.Floor(x1 / x2)
            x1 = x1 - q * x2
            y1 = y1 - q * y2
            If 0.0 > y1 Then
                '   *******************************
                detSign = qRes
                Exit Function
                '   *******************************
            ElseIf y1 > y2 Then
                '   *******************************
                detSign = -qRes
                Exit Function
                '   *******************************
            ElseIf x2 > x1 + x1 Then
                If y2 < y1 + y1 Then
                    '   *******************************
                    detSign = -qRes
                    Exit Function
                    '   *******************************
                End If
            ElseIf y2 > y1 + y1 Then
                '   *******************************
                detSign = qRes
                Exit Function
                '   *******************************
            Else
                x1 = x2 - x1
                y1 = y2 - y1
                qRes = -qRes
            End If

            ' Zero checks mirroring those after the first half-step, with the signs exchanged.
            If 0.0 = y1 Then
                If 0.0 = x1 Then
                    '   ********************************
                    detSign = 0
                Else
                    detSign = qRes
                    '   ********************************
                End If
                Exit Function
            ElseIf 0.0 = x1 Then
                '   ********************************
                detSign = -qRes
                Exit Function
            End If
        Loop
    End Function
#End Region

#Region "Arc"
    ''' <summary>
    ''' Appends points spaced 0.02 radians apart on the circle about cenPnt, strictly between
    ''' startPnt and endPnt, and returns how many it appended. cenPnt.pType chooses the sweep: 1
    ''' runs counterclockwise from start to end, 2 runs clockwise, and any other value adds nothing.
    ''' bEdgeDirection True steps from the start angle; False steps from the end angle, so the
    ''' sequence runs the other way.
    ''' </summary>
    Public Function addArcPoints(ByRef ringPointList As List(Of clsTopPnt), ByRef cenPnt As clsTopPnt, ByRef startPnt As clsTopPnt, ByRef endPnt As clsTopPnt, ByVal bEdgeDirection As Boolean) As Integer  'It will return the number of points added after the start point
        Dim i As Integer
        Dim pi As Double = 4 * Math.Atan(1)
        Dim n As Integer
        Dim zX, zY As Double
        Dim nRadius As Double
        Dim startAngle, EndAngle As Double
        Dim tmpAngle As Double
        Dim tmpX, tmpY As Double
        Dim arcAngle As Double
        Dim startIndex As Integer
        n = 0
        Try


            ' The radius is measured to startPnt only, so every generated point lies on the circle
            ' through startPnt even if endPnt sits at another distance.
            zX = cenPnt.X - startPnt.X
            zY = cenPnt.Y - startPnt.Y
            nRadius = Math.Sqrt(zX * zX + zY * zY)

            If bEdgeDirection = True Then 'Anticlock wise pnt

                If cenPnt.pType = 1 Then 'Outer arc
                    startAngle = Math.Atan2(startPnt.Y - cenPnt.Y, startPnt.X - cenPnt.X)
                    EndAngle = Math.Atan2(endPnt.Y - cenPnt.Y, endPnt.X - cenPnt.X)
                    ' Adding 2*pi when EndAngle <= startAngle keeps the counterclockwise sweep in
                    ' (0, 2*pi]; equal start and end angles give a full circle.
                    If EndAngle <= startAngle Then
                        EndAngle = EndAngle + 2 * pi
                    End If
                    arcAngle = 0.02 'In Radian
                    ' startIndex counts the whole 0.02 steps in the sweep, and the loop stops two
                    ' steps short, so the last point is at least 0.04 radians before the end. For
                    ' example, start 0 and end pi/2 give 1.5708/0.02 = 78.54, floored to 78, so
                    ' points at i = 1..76, the last at 1.52 radians. Sweeps under 0.06 radians add
                    ' no points.
                    startIndex = CInt(Math.Floor((EndAngle - startAngle) / arcAngle)) 'Y2-Y1/dY
                    For i = 1 To startIndex - 2
                        tmpAngle = startAngle + i * arcAngle
                        tmpX = cenPnt.X + nRadius * Math.Cos(tmpAngle)
                        tmpY = cenPnt.Y + nRadius * Math.Sin(tmpAngle)
                        ringPointList.Add(New clsTopPnt(tmpX, tmpY, 0))
                        n = n + 1
                    Next
                ElseIf cenPnt.pType = 2 Then 'Inner Arc Radial lines
                    startAngle = Math.Atan2(startPnt.Y - cenPnt.Y, startPnt.X - cenPnt.X)
                    EndAngle = Math.Atan2(endPnt.Y - cenPnt.Y, endPnt.X - cenPnt.X)
                    ' For pType 2 the start angle is lifted above the end angle, so the sweep
                    ' decreases clockwise from start to end.
                    If startAngle <= EndAngle Then
                        startAngle = startAngle + 2 * pi
                    End If
                    arcAngle = 0.02 'In Radian
                    startIndex = CInt(Math.Floor((startAngle - EndAngle) / arcAngle)) 'Y2-Y1/dY
                    For i = 1 To startIndex - 2
                        tmpAngle = startAngle - i * arcAngle
                        tmpX = cenPnt.X + nRadius * Math.Cos(tmpAngle)
                        tmpY = cenPnt.Y + nRadius * Math.Sin(tmpAngle)
                        ringPointList.Add(New clsTopPnt(tmpX, tmpY, 0))
                        n = n + 1
                    Next
                End If
            Else 'Clock wise point
                If cenPnt.pType = 1 Then 'Outer arc
                    startAngle = Math.Atan2(startPnt.Y - cenPnt.Y, startPnt.X - cenPnt.X)
                    EndAngle = Math.Atan2(endPnt.Y - cenPnt.Y, endPnt.X - cenPnt.X)
                    If EndAngle <= startAngle Then
                        EndAngle = EndAngle + 2 * pi
                    End If
                    arcAngle = 0.02 'In Radian
                    startIndex = CInt(Math.Floor((EndAngle - startAngle) / arcAngle)) 'Y2-Y1/dY
                    For i = 1 To startIndex - 2
                        ' Same counterclockwise span as the True branch, but the points are
                        ' generated stepping back from the end angle.
                        tmpAngle = EndAngle - i * arcAngle
                        tmpX = cenPnt.X + nRadius * Math.Cos(tmpAngle)
                        tmpY = cenPnt.Y + nRadius * Math.Sin(tmpAngle)
                        ringPointList.Add(New clsTopPnt(tmpX, tmpY, 0))
                        n = n + 1
                    Next
                ElseIf cenPnt.pType = 2 Then 'Inner Arc Radial lines
                    startAngle = Math.Atan2(startPnt.Y - cenPnt.Y, startPnt.X - cenPnt.X)
                    EndAngle = Math.Atan2(endPnt.Y - cenPnt.Y, endPnt.X - cenPnt.X)
                    If startAngle <= EndAngle Then
                        startAngle = startAngle + 2 * pi
                    End If
                    arcAngle = 0.02 'In Radian
                    startIndex = CInt(Math.Floor((startAngle - EndAngle) / arcAngle)) 'Y2-Y1/dY
                    For i = 1 To startIndex - 2
                        ' Same clockwise span as the pType 2 case above, but the points are
                        ' generated stepping up from the end angle toward the start.
                        tmpAngle = EndAngle + i * arcAngle
                        tmpX = cenPnt.X + nRadius * Math.Cos(tmpAngle)
                        tmpY = cenPnt.Y + nRadius * Math.Sin(tmpAngle)
                        ringPointList.Add(New clsTopPnt(tmpX, tmpY, 0))
                        n = n + 1
                    Next
                End If

            End If
            Return n
        Catch ex As Exception
            ' Any exception returns 0, although points appended before the failure stay in
            ' ringPointList.
            Return 0
        End Try

    End Function
#End Region

End Module
End Namespace
