Option Strict Off
Option Explicit On
Imports System.Math
Imports System
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms
Imports JalneVik


Namespace App
Module LineRasterizer
    ''' <summary>
    ''' Lists the grid cells a segment crosses, each with a height interpolated linearly from z1 to
    ''' z2; returns Nothing on any error.
    ''' </summary>
    Public Function ETR_ThickLine(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double) As Point3D()
        Dim xyzList As New List(Of Point3D)

        Try
            Dim xx As Double = x1
            Dim yy As Double = y1
            Dim zz As Double = z1
            Dim dx As Double = x2
            Dim dy As Double = y2
            Dim dz As Double = z2
            ' Orders endpoints so x only increases; z swaps with its point so heights still match.
            If x1 > x2 Then
                xx = x2
                yy = y2
                zz = z2
                dx = x1
                dy = y1
                dz = z1
            End If


            If Floor(xx) = Floor(dx) Then
                ' line is vertical: avoid div by zero in sloping computation
                Dim ival As Integer = Floor(xx)
                ' Cells run from j0 to j1 inclusive; e.g. y 2.5 to 5.1 gives rows 2 to 5, z
                ' stepping by a third of the rise per row.
                Dim j0 As Integer = Floor(yy)
                Dim j1 As Integer = Floor(dy)
                Dim dj As Integer = j1 - j0
                Dim zDiff As Double
                ' Both ends in one cell gives a single point with the start height.
                If dj Then
                    zDiff = (dz - zz) / Abs(dj)
                Else
                    zDiff = 0.0
                End If
                Dim jMin As Integer
                jMin = 1
                If (yy > dy) Then
                    jMin = -1
                End If
                Dim lpz As Double = zz
                Dim j As Integer
                For j = j0 To j1 Step jMin
                    xyzList.Add(New Point3D(ival, j, CSng(lpz)))
                    lpz += zDiff
                Next

            ElseIf Floor(yy) = Floor(dy) Then
                Dim jval As Integer = Floor(yy)
                Dim i0 As Integer = Floor(xx)
                Dim i1 As Integer = Floor(dx)
                Dim di As Integer = i1 - i0

                Dim zDiff As Double
                If di Then
                    zDiff = (dz - zz) / (di)
                Else
                    zDiff = 0
                End If
                Dim iMin As Integer
                iMin = 1
                If (xx > dx) Then
                    iMin = -1
                End If

                Dim lpz As Double = zz
                Dim i As Integer
                For i = i0 To i1 Step iMin
                    xyzList.Add(New Point3D(i, jval, CSng(lpz)))
                    lpz += zDiff
                Next

            Else

                Dim delta As Double = dy - yy
                delta /= dx - xx
                Dim de As Double
                Dim stn As Double = zz
                Dim denom As Double = dx - xx
                If denom Then
                    de = (dz - zz) / (denom)
                Else
                    de = 0
                End If
                Dim i As Integer, j As Integer
                Dim ddy As Double
                Dim fx As Double, fxadj As Double
                Dim newx As Double, newy As Double
                ' Each pass adds the current cell, then moves to whichever comes first, the next
                ' whole x or the next row boundary.
                Do While xx < dx 'is parametric, give min & max ranges for xx
                    i = Floor(xx)
                    j = Floor(yy)
                    xyzList.Add(New Point3D(i, j, CSng(stn)))

                    ' e.g. xx 2.3 gives fx 0.7, while a whole xx gives a full step of 1.
                    fx = Floor(xx + 1) - xx 'adjust
                    fxadj = fx * delta
                    'already the same cells?
                    If Int(Floor(yy + fxadj)) = j Then
                        xx += fx
                        yy += fxadj
                        stn += fx * de

                    ElseIf delta < 0 Then
                        fxadj = j - yy
                        ' Forces yy strictly past the row edge, because when yy already sits on it
                        ' a zero step would never leave the cell.
                        If fxadj > -0.0000000001 Then
                            fxadj = -0.0000000001
                        End If
                        fx = fxadj / delta
                        xx += fx
                        yy += fxadj
                        stn += fx * de
                    Else
                        fxadj = (j + 1) - yy
                        If fxadj < 0.0000000001 Then
                            fxadj = 0.0000000001
                        End If
                        fx = fxadj / delta
                        xx += fx
                        yy += fxadj
                        stn += fx * de
                    End If
                Loop
            End If
            Return xyzList.ToArray
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Integer Bresenham line that returns every cell from start to end inclusive, with z always 0.
    ''' </summary>
    Public Function ETR_BrezLine(ByVal x As Integer, ByVal y As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Point3D()
        Dim pt As Point3D
        Dim dy As Integer = x2 - x
        Dim dx As Integer = y2 - y
        Dim xInc As Integer = 0
        Dim yInc As Integer = 0
        Dim xInc2 As Integer = 0
        Dim yInc2 As Integer = 0
        Try
            'get directions of travel
            If dy < 0 Then
                xInc = -1
            ElseIf dy > 0 Then
                xInc = 1
            End If
            If dx < 0 Then
                yInc = -1
            ElseIf dx > 0 Then
                yInc = 1
            End If
            If dy < 0 Then
                xInc2 = -1
            ElseIf dy > 0 Then
                xInc2 = 1
            End If
            Dim a As Integer = Math.Abs(dy)
            Dim b As Integer = Math.Abs(dx)
            ' Whichever span is longer drives the loop; plain steps move along it only, overflow
            ' steps also move the other axis.
            If a <= b Then
                a = Math.Abs(dx)
                b = Math.Abs(dy)
                If dx < 0 Then
                    yInc2 = -1
                ElseIf dx > 0 Then
                    yInc2 = 1
                End If
                xInc2 = 0
            End If
            Dim pts(a) As Point3D
            Dim cnt As Integer = 0
            ' Starting at half the long span rounds to the nearest cell; (0,0) to (4,2) gives
            ' (0,0),(1,1),(2,1),(3,2),(4,2).
            Dim num As Integer = a >> 1
            For cnt = 0 To a
                pt = New Point3D(x, y, 0)
                pts(cnt) = pt
                num += b
                If num >= a Then
                    num -= a
                    x += xInc
                    y += yInc
                Else
                    x += xInc2
                    y += yInc2
                End If
            Next
            Return pts
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Module
End Namespace
