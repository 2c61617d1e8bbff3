' Reads a binary stream of point records, adds interpolated points along each one, and writes the
' results to a new binary file in the same layout. Each record is a sub-row count and a point
' count, followed by that many x/y/z triples. A byte counter tracks progress and shows when the
' input is exhausted. For valid points, InterpolateAtPoint results are compared, and where
' consecutive results differ, points from TraceSegmentIntersections are inserted between them.
' Runs of no-data points are then collapsed to one marker, while an optional form handles progress
' and cancellation.
Imports System.Math
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor

Namespace JalneVik
Partial Public Class Tin
#Region "Binary parser"
    Private Const cprocessing As String = "section index file exported"
    Private Const cpercentcom As String = " % Done"
    Private Const cHeaderBinFileReadError As String = "Error Exporting Section Index: "
    ''' <summary>
    ''' Returns zero or the negated number of points added (valid input points plus inserted ones),
    ''' 1000001 on cancel, or 1000099 after any exception. rootlen must be the byte offset the
    ''' reader is already at, because the loop stops once it reaches filelen.
    ''' </summary>
    Private Function SimplifyToFile(ByRef reader As IO.BinaryReader, ByVal filelen As Long, ByVal rootlen As Long, ByVal outbinaryTin As String, ByVal EPSILON As Double, ByRef frm As frmRun) As Integer
        Dim progcounter As Integer, progMod As Integer
        Dim x As Double, y As Double, z As Single
        Dim vertexCount As Integer
        Dim pointCount As Integer
        Dim pRowsAdded As Integer
        Dim newp As clsPoint, p0 As clsVertex
        Dim aPoints As List(Of clsPoint)
        Dim errstr As String, caption As String, response As Boolean
        Dim pp As clsPoint
        Dim ppl As List(Of clsPoint)
        Dim chunk As List(Of clsPoint), k As Integer, ext As Integer
        Dim allZero As Boolean
        Dim versionZpoint As Boolean
        Dim z1temp As Object, z0temp As Object
        Dim vertexCountOutput As Integer, jj As Integer, moreVts As Boolean
        Dim epx As Integer, sp As Integer
        p0 = Nothing : newp = Nothing : pRowsAdded = 0 : versionZpoint = False
        Dim writer As IO.BinaryWriter = Nothing
        Try
            _epsilon = EPSILON
            writer = New IO.BinaryWriter(IO.File.Open(outbinaryTin, IO.FileMode.Create))

            ' Progress reporting is on only when a form is passed. With Nothing the function runs
            ' silently and never checks for cancellation.
            If Not frm Is Nothing Then versionZpoint = True
            If versionZpoint Then
                progcounter = 100
                runTIN.GetMagnitudeDivisor(progcounter, progMod, pointCount)
                frm.initStep(frmRun.cProgress, cprocessing, 0, progMod, pointCount)
                frm.Show() : System.Windows.Forms.Application.DoEvents()
            End If

            While filelen > rootlen
                If versionZpoint Then
                    progcounter = CInt(rootlen * 100 \ filelen)
                    ' Progress is the percent of bytes consumed. The form is touched only after
                    ' that percent has advanced by pointCount since the last shown value; for
                    ' example, pointCount 5 and 37% gives sp = 35.
                    If progcounter - sp >= pointCount Then
                        If frm.cancelPressed Then
                            errstr = "User cancelled." : caption = "Cancel"
                            response = App.DialogHelper.reportError(errstr, caption, False)
                            writer.Close()
                            ' The form is left shown on this path.
                            Return 1000001
                        End If
                        sp = progcounter \ pointCount * pointCount
                        frm.progressMessage = sp.ToString() & cpercentcom
                        frm.updateProgress("", "", sp)
                    End If
                End If
                'row counter
                epx = reader.ReadInt32() 'sub-row count
                vertexCountOutput = reader.ReadInt32() 'total points
                ' The two Int32 headers take 8 bytes. rootlen must track the reader exactly, or
                ' the loop condition drifts.
                rootlen += 8
                'reads and parses all points in the breakline
                vertexCount = epx + 3 : aPoints = New List(Of clsPoint)
                For jj = 1 To vertexCountOutput
                    x = reader.ReadDouble()
                    y = reader.ReadDouble()
                    z = reader.ReadSingle()
                    rootlen += 20 'space for doubles(8bytes) + float (4bytes)
                    aPoints.Add(New clsPoint(x, y, z))
                Next
                newp = Nothing : z0temp = Nothing : ext = 0 : moreVts = False

                ppl = New List(Of clsPoint)
                ' A record with zero points throws at aPoints(0) and ends in the Catch path.
                While Not moreVts
                    pp = aPoints(ext)
                    ' Points with a zero x or y, or the sentinel z, are passed through untouched.
                    ' They are not counted and do not become newp, so the next valid point links
                    ' to the last valid one across the gap.
                    If (pp.x <> 0D) And (pp.y <> 0D) And (pp.z <> 2.1474836E+09F) Then
                        z1temp = InterpolateAtPoint(pp.x, pp.y, pp.z)
                        If newp IsNot Nothing Then
                            ' Compares the InterpolateAtPoint results as object references.
                            If z1temp IsNot z0temp Then
                                ' Inserted points go before pp, which keeps the list in traversal
                                ' order, and each one counts toward the return value.
                                chunk = TraceSegmentIntersections(newp, pp, z0temp, z1temp)
                                If chunk IsNot Nothing Then
                                    'add the point list
                                    For k = 0 To chunk.Count - 1
                                        ppl.Add(chunk(k))
                                        pRowsAdded += 1
                                    Next
                                End If
                            End If
                        End If
                        ppl.Add(pp)
                        pRowsAdded += 1
                        newp = pp
                        z0temp = z1temp
                    Else
                        ppl.Add(pp)
                    End If
                    ext += 1 : If ext = aPoints.Count Then moreVts = True
                End While
                Dim ppl2 As New List(Of clsPoint)
                allZero = False
                ' Consecutive no-data points collapse to a single marker; for example, valid, gap,
                ' gap, valid becomes valid, marker, valid. Any other point resets the flag, so a
                ' later gap gets its own marker.
                For jj = 0 To ppl.Count - 1
                    pp = ppl(jj)
                    If pp.x <> _dZero And pp.z = NoDataZ Then
                        'missing value
                        If allZero = False Then
                            ppl2.Add(New clsPoint(_dZero, _dZero, 2.1474836E+09F)) : allZero = True
                        End If
                    Else
                        'Add point to temp
                        ppl2.Add(pp) : allZero = False
                    End If
                Next
                ' Records with two or fewer points after collapsing are dropped, and kept records
                ' retain the input's sub-row count.
                If ppl2.Count > 2 Then
                    writer.Write(epx) : writer.Write(ppl2.Count)
                    For ext = 0 To ppl2.Count - 1
                        writer.Write(ppl2(ext).x)
                        writer.Write(ppl2(ext).y)
                        writer.Write(ppl2(ext).z)
                    Next
                End If
            End While
            If versionZpoint Then frm.Hide() : System.Windows.Forms.Application.DoEvents()
            writer.Close() : Return 0 - pRowsAdded
        Catch ex As Exception
            ' The output file keeps whatever records were written before the failure.
            If writer IsNot Nothing Then writer.Close()
            errstr = cHeaderBinFileReadError & ex.Message & App.NativeMethods.enter()
            caption = "Cancel" : response = App.DialogHelper.reportError(errstr, caption, False)
            Return 1000099
        End Try
    End Function
#End Region
End Class
End Namespace
