Partial Public Class TinSurface

#Region "export TIN as Section Index file"
    'worker for exportTinAsSecIdx - just write out tin as section index - for now for debugging,
    'or to comtemplate whether it might be nice to be able to repair TINs
    ''' <summary>
    ''' export current TIN as section index file 
    ''' </summary>
    ''' <param name="brIn"></param>
    ''' <param name="lngFileSize"></param>
    ''' <param name="lngBytesRead"></param>
    ''' <param name="strOutFile"></param>
    ''' <param name="dblEps"></param>
    ''' <param name="fRun"></param>
    ''' <returns>negative number of vertices output, or error code</returns>
    ''' <remarks></remarks>
    Private Function ExportPoints(ByRef brIn As IO.BinaryReader, ByVal lngFileSize As Long,
                                          ByVal lngBytesRead As Long, ByVal strOutFile As String,
                                          ByVal dblEps As Double, ByRef fRun As frmRun) As Integer
        Dim iPctIncr As Integer
        Dim iPctDone As Integer
        Dim lngBytesPerPctDone As Integer
        Dim ptLast As clsVertex = Nothing
        Dim vtxCurr As clsVertex = Nothing
        Dim ptCurr As clsPoint
        Dim iPctThisDone As Integer
        Dim lngPtsCount As Integer
        Dim iVertexCt As Integer = 0                       'count of points written for current file
        Dim bOpenedForm As Boolean = False                          'whether a progress form was passed in
        Dim dblX As Double
        Dim dblY As Double
        Dim flElev As Single
        Dim brTarget As IO.BinaryWriter = Nothing        'output index file
        Dim lngX As Integer
        Dim i As Integer

        'open target file and transfer everything but extruded vertices and references
        Try
            _epsilon = dblEps                                       'transfer the tolerance
            ' FileMode.Create overwrites any existing file.
            brTarget = New IO.BinaryWriter(IO.File.Open(strOutFile, IO.FileMode.Create))

            If Not fRun Is Nothing Then bOpenedForm = True
            If bOpenedForm Then
                tCommon.GetOrderOfMagnitude(100, iPctIncr, lngBytesPerPctDone)
                fRun.initStep("Exporting section index ...", "section index file exported", 0, iPctIncr, lngBytesPerPctDone)
                fRun.Show()
                Application.DoEvents()
            End If

            Do While lngBytesRead < lngFileSize
                'update progress indicator
                If bOpenedForm Then
                    ' Integer division on Long values, so 500 of 2000 bytes read gives 25.
                    iPctThisDone = CInt(lngBytesRead * 100 \ lngFileSize)
                    ' Progress is refreshed, and cancel is checked, only after progress has moved
                    ' by at least one step, so a cancel takes effect only at these points.
                    If (iPctThisDone - iPctDone) >= lngBytesPerPctDone Then
                        If fRun.cancelPressed Then
                            tCommon.ET_WriteLogEntry("Operation Cancelled by User", "Error", False)
                            ' A positive code keeps a cancel apart from the zero or negative count
                            ' returned on success.
                            Return 1000001
                        End If
                        ' This rounds down to a multiple of the step, so 37 with a step of 5 shows
                        ' 35.
                        iPctDone = (iPctThisDone \ lngBytesPerPctDone) * lngBytesPerPctDone
                        fRun.progressMessage = iPctDone.ToString + " % Done"
                        fRun.updateProgress("", "", iPctDone)
                    End If
                End If

                'read in one tin
                lngX = brIn.ReadInt32                   '# of vertices
                lngPtsCount = brIn.ReadInt32
                ' The group header is two Int32 values, 8 bytes. lngBytesRead must follow the
                ' stream exactly or the outer loop will misjudge the end.
                lngBytesRead += 8
                Dim lngNumVertices As Integer = lngX + 3                        'add 3 for corners
                Dim vertices As New List(Of clsPoint)       'list of points as read in - will contain corners
                For i = 1 To lngPtsCount
                    dblX = brIn.ReadDouble
                    dblY = brIn.ReadDouble
                    flElev = brIn.ReadSingle
                    ' Each point is two Doubles and a Single, 8 + 8 + 4 = 20 bytes.
                    lngBytesRead += 20
                    vertices.Add(New clsPoint(dblX, dblY, flElev))
                Next i

                'vertices can't be saved directly vecause they may contain gaps. We need to add back in
                'the points that lie between consecutive vertices in different polys
                Dim ptPrev As clsPoint = Nothing
                Dim objPrevTinId As Object = Nothing
                Dim ix As Integer = 0
                Dim bDone As Boolean = False                        'will be true when all input vertices are processed
                Dim tinVertices As New List(Of clsPoint)            'contains the next tin broken by tile gaps
                Do Until bDone
                    ' An empty group throws here, and the Catch below returns 1000099.
                    ptCurr = vertices(ix)
                    ' A point with zero X or Y, or with Z at Int32.MaxValue, is a break. It is
                    ' kept without an element lookup, is not counted, and leaves ptPrev unchanged.
                    If ptCurr.X <> 0 And ptCurr.Y <> 0 And ptCurr.Z <> Int32.MaxValue Then
                        'this is a normal point. Construct the flags*id object again for this point to determine if point is in the same polygon as pervious
                        Dim objTinId As Object = LocateElement(ptCurr.X, ptCurr.Y, ptCurr.Z)
                        If Not ptPrev Is Nothing Then
                            ' This compares object identity, not value equality.
                            If Not objTinId Is objPrevTinId Then
                                'previous and current points are in different polys, collect the
                                'points that lie between them
                                Dim ptBreaks As List(Of clsPoint) = CollectNeighbourPoints(ptPrev, ptCurr, objPrevTinId, objTinId)
                                If Not ptBreaks Is Nothing Then
                                    'output any breaks in the line
                                    For ib As Integer = 0 To ptBreaks.Count - 1
                                        tinVertices.Add(ptBreaks(ib))
                                        iVertexCt += 1
                                    Next ib
                                End If
                            End If
                        End If

                        tinVertices.Add(ptCurr)     'all we need do here is collect consecutive points
                        iVertexCt += 1

                        ' ptPrev always holds the last normal point, so a break between two points
                        ' does not reset the element comparison.
                        ptPrev = ptCurr
                        objPrevTinId = objTinId
                    Else
                        '^ptCurr is a breaking point so add it to the list
                        tinVertices.Add(ptCurr)
                    End If
                    ix += 1
                    If ix = vertices.Count Then bDone = True            'done when we process all input vertices
                Loop

                'now output the good vertices in the list, collapsing consecutive gapped vertices
                'into a single breaking point
                Dim tinFinal As New List(Of clsPoint)           'will contain nonBreaking TIN
                Dim dblPrevGapped As Boolean = False
                For ib As Integer = 0 To tinVertices.Count - 1
                    ptCurr = tinVertices(ib)
                    ' Gapped points are those with X not equal to _dZero and Z equal to DefaultZ.
                    ' Each run of them becomes one marker point.
                    If ptCurr.X <> _dZero And ptCurr.Z = DefaultZ Then      'a gapped vertex
                        If Not dblPrevGapped Then                       'only write out the first gapped vertex
                            tinFinal.Add(New clsPoint(_dZero, _dZero, Int32.MaxValue))
                            dblPrevGapped = True
                        End If
                    Else
                        tinFinal.Add(ptCurr)
                        dblPrevGapped = False
                    End If
                Next ib
                ' A group with fewer than 3 points is dropped, but its points stay counted in
                ' iVertexCt.
                If tinFinal.Count > 2 Then                     'make sure minimum of 3 verttices will be output
                    ' This writes the count read from the input, not one recomputed from tinFinal.
                    brTarget.Write(lngX)                '# of interior vertices
                    brTarget.Write(tinFinal.Count)    '# of successive verticarx
                    For ib As Integer = 0 To tinFinal.Count - 1
                        ' Output points use the same 20-byte layout as the input.
                        brTarget.Write(tinFinal(ib).X)
                        brTarget.Write(tinFinal(ib).Y)
                        brTarget.Write(tinFinal(ib).Z)
                    Next ib
                End If
            Loop

            If bOpenedForm Then fRun.Hide() : Application.DoEvents()            'close the progress form
            brTarget.Close()            'close the output file
            ' The count is negated so that success is zero or below and error codes stay positive.
            Return 0 - iVertexCt
        Catch ex As Exception
            tCommon.ET_WriteLogEntry("Error Exporting Section Index: " & ex.Message & tCommon.ET_GetVerString(), "Error", False)
            Return 1000099
        Finally
            If Not brTarget Is Nothing Then brTarget.Close()
        End Try
    End Function
#End Region

End Class
