Option Explicit On
Option Infer Off
Option Strict On
Imports System.Runtime.InteropServices
Public Module tCommon

    'logDel is used with the ET_WriteLogEntry delegate, which defLog points to WriteLogToFile or ETS_WriteLogEntry
    Public Delegate Function logDel(ByRef sMessage As String, ByRef sFunction As String, _
                             ByRef bDate As Boolean) As Boolean
    'verDel is used with ET_GetVerString, which defLog points to GetVersionString or ETS_GetVerString
    Public Delegate Function verDel() As String

    'used to communicate the two DLLs.
    Public ET_WriteLogEntry As logDel
    Public ET_GetVerString As verDel

#Region ""
    'version and build constants
    Public Const cETGW_Version As String = "10.1"
    Public Const cETS_Version As String = "4.0"
    Public Const cET_ArcGISversion As String = "9.2"
    Public Const cET_Build As String = "15 Sept 2011"

#End Region

    ' A structure for holding window details
    ' ... used to ensure that the Progress bar is displayed in the correct place
    Public Structure RECT
        ''' <summary>
        ''' The field order Left, Top, Right, Bottom matches the Win32 RECT that GetWindowRect fills
        ''' through ByRef, so the fields must not be reordered.
        ''' </summary>
        Dim Left, Top, Right, Bottom As Integer
    End Structure

    Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Private Declare Function GetDesktopWindow Lib "user32.dll" () As Integer

    ' routine that determines where to put the progress form
    Private Sub GetWinPosition(ByVal lh As Integer, ByRef XPos As Integer, ByRef YPos As Integer)
        ' Nothing zero-fills all four fields. res is never read, so if GetWindowRect fails, r
        ' keeps these zeros and the form is placed at -153,-111.
        Dim r As RECT = Nothing
        Dim res As Integer
        Dim xx As Integer
        Dim yy As Integer

        ' if child handle is 0 ... ie parent has not been passed then
        ' use the desktop as the parent window.
        If lh = 0 Then
            lh = GetDesktopWindow()
        End If
        res = GetWindowRect(lh, r)
        ' The window's centre is found by integer division and then shifted to the form's top-left
        ' corner. For example, a window from 0,0 to 1920,1080 gives a centre of 960,540 and a form
        ' position of 807,429.
        xx = (r.Left + r.Right) \ 2
        yy = (r.Top + r.Bottom) \ 2

        XPos = xx - 153
        YPos = yy - 111
    End Sub

    ' defines the log format in advance ...
    Private sLogFormat As String   ' holds the format selection
    ''' <summary>
    ''' Only the exact, case-sensitive strings "ETGW" and "ETS" are recognised. Any other value
    ''' leaves both delegates and sLogFormat unchanged. Until one of them has been passed,
    ''' ET_WriteLogEntry and ET_GetVerString are Nothing, and every ti function calls
    ''' ET_WriteLogEntry in its Catch, so defLog must run before any of them.
    ''' </summary>
    Public Sub defLog(ByVal s As String)
        Try
            If s = "ETGW" Then
                ET_WriteLogEntry = AddressOf WriteLogToFile
                ET_GetVerString = AddressOf GetVersionString
                sLogFormat = s
            End If
            If s = "ETS" Then
                ET_WriteLogEntry = AddressOf ETS_WriteLogEntry
                ET_GetVerString = AddressOf ETS_GetVerString
                sLogFormat = s
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "Procedures for ETGeoWizards"

    ' Convert the binary linefeatures file output by ET_SupportFunctions10 overlay functions
    ' (or the executables 4,5,10,11,16,17,18 etc) into a Arc/Info ESRI TIN 
    Public Function tiCreateESRITin(ByVal binFileName As String, ByVal sOutFName As String, ByVal dFuzzy As Double, _
                                    ByVal breakType As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert Binary Lines to ESRI TIN"
            End If

            Dim cTin As New TinSurface
            If breakType = String.Empty Then
                ' PF is still Nothing when bP is False and is passed on as it is. An empty
                ' breakType adds points only. Any other value goes to createTinLines as the break
                ' type alongside "SOFT".
                lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            Else
                lRes = cTin.createTinLines(binFileName, dFuzzy, "SOFT", breakType, PF) ' add TIN lines
            End If
            ' A negative result means the build step succeeded. A zero or positive code skips
            ' writeTin and is returned unchanged as the function result.
            If lRes < 0 Then
                lRes = cTin.writeTin(sOutFName, PF) 'Write the TIN in ESRI format
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiCreateESRITin", False)
            ' Any exception is logged with its message and reported as 1000098. The same code is
            ' returned when a .tin file cannot be read.
            Return 1000098
        End Try

        Return res
    End Function


    ' Convert the binary linefeatures file output by ET_SupportFunctions10 overlay functions
    ' (or the executables 4,5,10,11,16,17,18 etc) into a Arc/Info ESRI TIN Zs attached to Triangle Polygons
    Public Function tiCreatePolygonZTin(ByVal binFileName As String, ByVal outBinName As String, _
                                        ByVal dFuzzy As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                ' sLogFormat also picks the title. If neither format has been set, titleText is
                ' not assigned at all.
                If sLogFormat = "ETGW" Then
                    PF.titleText = "Convert Elevation Lines to Elevation Polygons"
                ElseIf sLogFormat = "ETS" Then
                    PF.titleText = "Convert Binary Lines to Polygon Tin"
                End If

            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            ' Here only exactly -1 lets the triangles be written. Any other result, negative or
            ' not, is returned without output.
            If lRes = -1 Then
                lRes = cTin.wTriangles(outBinName, PF)          ' output the triangles to ESRI
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiCreatePolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function


    ' Convert the specified ESRI TIN into a Polygon Tin
    Public Function tiESRITin2PolygonZTin(ByVal sInTinFullName As String, ByVal triFileName As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object
        Dim bok As Boolean                  ' result of Read TIN procedure

        Try

            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                If sLogFormat = "ETGW" Then
                    PF.titleText = "Convert ESRI Tin to Polygon Tin"
                ElseIf sLogFormat = "ETS" Then
                    PF.titleText = "Convert ESRI Tin to Polygon Tin"
                End If
            End If

            Dim cTin As New TinSurface
            ' readTin reports success as a Boolean rather than a result code. When it is False,
            ' the function returns 1000098 after the clean-up below.
            bok = cTin.readTin(sInTinFullName, PF)      ' read the TIN from a .tin file
            If bok Then
                lRes = cTin.wTriangles(triFileName, PF)          ' output the triangles to ESRI
            Else
                lRes = 1000098
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiESRITin2PolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function


    ' Convert the binary Polygon Tin points into an ESRI Tin.
    Public Function tiPolygonZTin2ESRITin(ByVal binFileName As String, ByVal sOutTinName As String, ByVal dFuzzy As Double, _
                                          ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes

        Try

            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert Polygon Tin to ESRI Tin"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            If lRes < 0 Then
                lRes = cTin.writeTin(sOutTinName, PF)          ' output the triangles to ESRI
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage

            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiPolygonZTin2ESRITin", False)
            Return 1000098
        End Try

        Return res
    End Function


    ' Create a concave hull around points or edges in the basewave File
    Public Function tiCreateConcaveHull(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, _
                                        ByVal dDist As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert Binary Points to Concave Polygons"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            ' Only exactly -1 from createNPoints leads on to the hull. dDist is passed through
            ' unchanged.
            If lRes = -1 Then
                lRes = cTin.wConcaveHull(dDist, outBinName, PF)
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiCreateConcaveHull", False)
            Return 1000098
        End Try

        Return res
    End Function

    ' Create hulls around clusters of points (or end points of lines in the Rose growth application)
    Public Function tiCreateClusterPolygons(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, _
                                            ByVal dDist As Double, ByVal bHoles As Boolean, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Create Cluster Propagation Hulls Around Nodes"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            If lRes = -1 Then
                lRes = cTin.wClusterPolygons(dDist, outBinName, bHoles, PF)
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiCreateClusterPolygons", False)
            Return 1000098
        End Try

        Return res
    End Function

    ' Create Thiessen Polygons around the input points without creating a TriAngPolys file
    Public Function tiCreateThiessen(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, _
                                     ByVal dBufferDist As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Create Thiessen Polygons Around Nodes"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            If lRes = -1 Then
                lRes = cTin.wThiessenPolygons(outBinName, dBufferDist, PF)
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiCreateConcaveHull", False)
            Return 1000098
        End Try

        Return res
    End Function

    ' Aggregate EnrichmentPolygons or Polygons containing lines in Frazil Transects.
    Public Function tiAggregatePolygons(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, _
                                        ByVal dAggTol As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Aggregate or Coalesce Cell Polygons written to BaseWave"
            End If

            Dim cTin As New TinSurface
            ' Polygons are loaded with "SOFT_CELLS" and "HARD_CELLS". Any negative result goes on
            ' to aggregation with dAggTol.
            lRes = cTin.createNBPolys(binFileName, dFuzzy, "SOFT_CELLS", "HARD_CELLS", PF)
            If lRes < 0 Then
                lRes = cTin.wAggregatePolygons(outBinName, dAggTol, PF)
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiAggregatePolygons", False)
            Return 1000098
        Finally
        End Try

        Return res
    End Function

    ' Create Centrelines inside or outside the Binary Polygons
    Public Function tiCreateCenterlines(ByVal binFileName As String, ByVal outBinName As String, _
                                        ByVal dFuzzy As Double, ByVal dMin As Double, ByVal dMax As Double, _
                                        ByVal sType As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer
        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim lRes, res As Integer       ' result codes
        Dim PF As frmRun = Nothing          ' progress form
        Dim gok As Boolean          ' used to release TIN object
        Dim CTIn As TinSurface
        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Create Centerlines"
            End If
            CTIn = New TinSurface
            ' sType must be exactly "in" or "out", case-sensitive. Any other value runs neither
            ' branch, so lRes stays 0 and the function returns 0 without writing anything.
            If sType = "in" Then                             ' Create centrelines inside polygons only
                lRes = CTIn.createNBPolys(binFileName, dFuzzy, "SOFT_CELLS", "HARD_CELLS", PF)
                If lRes = -1 Then
                    lRes = CTIn.wCenterLinesIn(outBinName, dMin, dMax, PF)
                End If
            ElseIf sType = "out" Then                           ' Create centrelines both outside and inside the polygons
                ' Only the first break type differs from the "in" case: "SOFT_POLY" instead of
                ' "SOFT_CELLS".
                lRes = CTIn.createNBPolys(binFileName, dFuzzy, "SOFT_POLY", "HARD_CELLS", PF)
                If lRes = -1 Then
                    lRes = CTIn.wCenterlinesOut(outBinName, dMin, dMax, PF)
                End If
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = CTIn.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiCreateCenterLines", False)
            Return 1000098
        Finally

        End Try

        Return res
    End Function
#End Region


#Region "ETS Procedures"


    ''' <summary>
    ''' Builds polygons from binary lines through clsTopology instead of a TIN, so this function has
    ''' no releaseTIN step.
    ''' </summary>
    Public Function tiBuildPolygonsP(ByVal binFileName As String, ByVal outBinName As String, _
                                            ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert Binary Lines to Polygons from P Score"
            End If

            Dim cTop As New clsTopology
            ' Each stage works on what the stage before it built. createTopology accepts any
            ' negative result, the later stages continue only on exactly -1, and the first other
            ' code stops the chain and is returned.
            lRes = cTop.createTopology(binFileName, PF)      ' build the topology
            If lRes < 0 Then
                lRes = cTop.removeDangles(PF)
                If lRes = -1 Then
                    lRes = cTop.constructPolygons(PF)
                    If lRes = -1 Then
                        lRes = cTop.createPolygons(outBinName, PF)
                    End If
                End If
            End If

            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiBuildPolygonstoP", False)
            Return 1000098
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Builds polygons from binary lines through a TIN, with dTol as the fuzzy tolerance.
    ''' </summary>
    Public Function tiBuildPolygonsN(ByVal binFileName As String, ByVal outBinName As String, ByVal dTol As Double, _
                                     ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try

            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert Binary Lines to Polygons from P Score"
            End If

            Dim cTin As New TinSurface
            ' Lines are loaded with "SOFT" and "HARD_CELLS" as the break types.
            lRes = cTin.createNBLines(binFileName, dTol, "SOFT", "HARD_CELLS", PF)
            If lRes < 0 Then
                lRes = cTin.wBuildPolygons(outBinName, PF)
            End If

            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiBuildPolygonstoP", False)
            Return 1000098
        Finally
        End Try

        Return res
    End Function

    ' Create 'Gap' Polygons from Binary Polygons between SOFT polygons
    Public Function tiCleanPolygonGaps(ByVal binFileName As String, ByVal outBinName As String, ByVal dTol As Double, _
                                       ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try

            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Create Gap Polygons from Existing Polygons"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNBPolys(binFileName, dTol, "SOFT_CELLS", "HARD_CELLS", PF)
            ' Gap polygons are written only when loading returns exactly -1.
            If lRes = -1 Then
                lRes = cTin.wPolygonGaps(outBinName, PF)
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiAggregatePolygons", False)
            Return 1000098
        Finally
        End Try

        Return res
    End Function

    ' Add features read from binary lines or points to an ESRI TIN
    ' and write out the modified ESRI TIN
    Public Function tiModifyESRITin(ByVal sInTinFullName As String, ByVal binFileName As String, ByVal sOutFName As String, ByVal dFuzzy As Double, _
                                    ByVal breakType As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object
        Dim bok As Boolean                  ' result of Read TIN procedure

        Try
            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Add Binary Lines to Exisitng ESRI Tin"
            End If

            Dim cTin As New TinSurface
            bok = cTin.readTin(sInTinFullName, PF)      ' read the TIN from a .tin file
            If bok Then
                ' breakType picks exactly one add routine: empty for points, "HARD_CELLS" or
                ' "SOFT_LINES" for lines. Any other value leaves lRes at 0, so ComputeConvexHull and
                ' writeTin are skipped, two "Problem" entries are logged, and 0 is returned.
                If breakType = String.Empty Then
                    lRes = cTin.addTinPoints(binFileName, dFuzzy, PF)      ' add all points
                ElseIf breakType = "HARD_CELLS" Then
                    lRes = cTin.addHardLines(binFileName, dFuzzy, "SOFT", breakType, PF)
                ElseIf breakType = "SOFT_LINES" Then
                    lRes = cTin.addSoftLines(binFileName, dFuzzy, "SOFT", breakType, PF)
                End If
            Else
                ' After a failed read, lRes stays 0, so both checks below also log, giving three
                ' "Problem" entries and a result of 0.
                ET_WriteLogEntry("Could not read into ESRI TIN - tiModifyESRITin", "Problem", False)
            End If

            ' ComputeConvexHull runs only after the add step returned a negative result. writeTin runs
            ' only if ComputeConvexHull also returns a negative result. A failure at either step is logged
            ' and its code passed through.
            If lRes < 0 Then
                lRes = cTin.ComputeConvexHull() 'fix dup N scores in TIN .tin format
            Else
                ET_WriteLogEntry("Could not add points or lines to ESRI TIN - tiModifyESRITin", "Problem", False)
            End If

            If lRes < 0 Then
                lRes = cTin.writeTin(sOutFName, PF)          ' output the modified TIN in ESRI format
            Else
                gok = ET_WriteLogEntry("Could write ESRI TIN file - tiModifyESRITin", "Problem", False)
            End If

            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "Problem", False)
            Return 1000098
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Rebuilds a polygon TIN from its binary file, adds the feature-class points and writes the
    ''' triangles to triFileName.
    ''' </summary>
    Public Function tiModifyPolygonZTin(ByVal binFileNameTin As String, ByVal binFileNameFC As String, ByVal triFileName As String, _
                                        ByVal dFuzzy As Double, ByVal dFuzzy1 As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer
        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try

            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Add Binary Points to Exisitng Polygon Tin and Add Values"
            End If

            Dim cTin As New TinSurface
            ' The existing TIN points are loaded with dFuzzy and the feature-class points are
            ' added with dFuzzy1, so the two inputs can use different tolerances.
            lRes = cTin.createNPoints(binFileNameTin, dFuzzy, PF)      ' add all triangle centroid points
            If lRes < 0 Then
                lRes = cTin.addTinPoints(binFileNameFC, dFuzzy1, PF)         ' add new points from Feature Class
            End If
            If lRes < 0 Then
                lRes = cTin.ComputeConvexHull() 'fix dup N scores in TIN .tin format
            Else
                gok = ET_WriteLogEntry("Could not add points or lines to ESRI TIN - tiModifyESRITin", "Problem", False)
            End If

            If lRes < 0 Then
                lRes = cTin.wTriangles(triFileName, PF)          ' output the modified TIN
            Else
                gok = ET_WriteLogEntry("Could write ESRI TIN file - tiModifyESRITin", "Problem", False)
            End If


            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If
            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            gok = ET_WriteLogEntry(ex.Message, "Problem", False)
            Return 1000098
        End Try

        Return res
    End Function

#Region "Node Z Values (ETGW Only)"


    ' Output Nodes (Buttery Node) from TIN to binary point file
    Public Function tiNodesFromESRITin(ByVal sInTinFullName As String, ByVal outFileName As String, _
                                        ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object
        Dim bok As Boolean                  ' result of Read TIN procedure

        Try

            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert ESRI Tin to Nodes"
            End If

            Dim cTin As New TinSurface
            bok = cTin.readTin(sInTinFullName, PF)      ' read the TIN from a .tin file
            ' False makes wNodes output plain nodes. bNoFlat is fixed at False here; only the
            ' peaks-and-sinks functions take it from the caller.
            Dim bPeaksAndSinks As Boolean = False
            Dim bNoFlat As Boolean = False
            If bok Then
                lRes = cTin.wNodes(outFileName, bPeaksAndSinks, bNoFlat, PF)          ' output the nodes
            Else
                lRes = 1000098
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiESRITin2PolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function

    ' Output Nodes (Buttery Node) from TIN to binary point file
    Public Function tiNodesFromPolygonZTin(ByVal binFileName As String, ByVal outFileName As String, ByVal dFuzzy As Double, _
                                        ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try

            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert Polygon Tin to Nodes"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            Dim bPeaksAndSinks As Boolean = False
            Dim bNoFlat As Boolean = False
            ' A non-negative code from createNPoints is not passed back; the function returns
            ' 1000098 in its place.
            If lRes < 0 Then
                lRes = cTin.wNodes(outFileName, bPeaksAndSinks, bNoFlat, PF)          ' output the nodes
            Else
                lRes = 1000098
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiNodesFromPolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function

    ' Output Peaks and Sinks from TIN to binary point file
    ' NB bDoPeaksAndSinks = TRUE
    Public Function tiPeaksAndSinksFromESRITin(ByVal sInTinFullName As String, ByVal outFileName As String, _
                                               ByVal bNoFlat As Boolean, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object
        Dim bok As Boolean                  ' result of Read TIN procedure

        Try

            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert ESRI Tin to Peaks and Sinks"
            End If

            Dim cTin As New TinSurface
            bok = cTin.readTin(sInTinFullName, PF)      ' read the TIN from a .tin file
            ' True makes wNodes output peaks and sinks, with bNoFlat taken from the caller.
            Dim bDoPeaksAndSinks As Boolean = True
            If bok Then
                lRes = cTin.wNodes(outFileName, bDoPeaksAndSinks, bNoFlat, PF)          ' output the peaks and sinks
            Else
                lRes = 1000098
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiESRITin2PolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function

    ' Output Peaks and Sinks from TIN to Binary Point file
    Public Function tiPeaksAndSinksFromPolygonZTin(ByVal binFileName As String, ByVal outFileName As String, ByVal dFuzzy As Double, _
                                               ByVal bNoFlat As Boolean, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try

            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert ESRI Tin to Peaks and Sinks"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            Dim bDoPeaksAndSinks As Boolean = True

            ' A non-negative code from createNPoints is replaced by 1000098.
            If lRes < 0 Then
                lRes = cTin.wNodes(outFileName, bDoPeaksAndSinks, bNoFlat, PF)          ' output the peaks and sinks
            Else
                lRes = 1000098
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiESRITin2PolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function


#End Region



    ' Output EdgeAxis or EdgePerpMP lines from TIN to binary line file
    Public Function tiEdgesFromESRITin(ByVal sInTinFullName As String, ByVal outFileName As String, _
                                        ByVal sOption As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object
        Dim bok As Boolean                  ' result of Read TIN procedure

        Try

            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert ESRI Tin to EdgeAxis or EdgeMidPt Lines"
            End If

            Dim cTin As New TinSurface
            bok = cTin.readTin(sInTinFullName, PF)      ' read the TIN from a .tin file
            If bok Then
                lRes = cTin.wEdges(outFileName, sOption, PF)   ' output EdgeAxis or EdgeMidPt lines to binary file
            Else
                lRes = 1000098
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiESRITin2PolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function

    ' Output EdgePerpMP lines from Polygon TIN to binary line file
    Public Function tiEdgesFromPolygonZTin(ByVal binFileName As String, ByVal outFileName As String, ByVal dFuzzy As Double, _
                                 ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim xx As Integer, yy As Integer    ' location of progress form
        Dim PF As frmRun = Nothing          ' progress form
        Dim lRes, res As Integer            ' result codes
        Dim gok As Boolean                  ' used to release TIN object

        Try

            ' set up the progress form if required
            If bP Then
                GetWinPosition(hW, xx, yy)
                PF = New frmRun
                PF.Left = xx
                PF.Top = yy
                PF.titleText = "Convert Polygon Tin to EdgeAxis or EdgePerpPtMp Lines"
            End If

            Dim cTin As New TinSurface
            lRes = cTin.createNPoints(binFileName, dFuzzy, PF)      ' add all points
            ' A non-negative code from createNPoints is replaced by 1000098.
            If lRes < 0 Then
                ' The polygon TIN path always writes perpendicular edge midpoint lines. Only the
                ' ESRI TIN path takes sOption from the caller.
                Dim sOption As String = "EDGEPERPMPS" ' get Perp Edge Mid Points
                lRes = cTin.wEdges(outFileName, sOption, PF)          ' output EdgePerpPtMp lines to binary file
            Else
                lRes = 1000098
            End If
            If bP Then
                PF.Close() : PF.Dispose() 'remove progress form from screen and memory
            End If

            gok = cTin.releaseTIN()     'release the TIN from memory
            GC.Collect()        ' collect garbage
            res = lRes
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message, "tiEdgesFromPolygonZTin", False)
            Return 1000098
        End Try

        Return res
    End Function

#End Region


#Region "ET Support Functions Library Private functions"

#Region "Support Functions"

    ' Get Max power of 10 or entier Integer value (if less than 10)
    Friend Sub GetOrderOfMagnitude(ByRef check As Integer, ByRef returnVal As Integer, ByRef maxPowerOfTen As Integer)
        ' check is copied to returnVal unchanged. maxPowerOfTen is one tenth of the largest power
        ' of ten not above check when floor(Log10(check)) is 2 or more, and 1 otherwise. For
        ' example, 12345 gives floor(4.09) = 4 and 10^3 = 1000; 250 gives 2 and 10; 99 gives 1 and
        ' 1.
        returnVal = check
        Dim multiPlier As Double = Math.Log10(check)
        multiPlier = Math.Floor(multiPlier)
        ' A zero or negative check makes Log10 return -Infinity or NaN. Neither compares above 1,
        ' so the result is 1.
        If multiPlier > 1 Then
            maxPowerOfTen = CInt(Math.Pow(10, (multiPlier - 1)))
        Else
            maxPowerOfTen = 1
        End If
    End Sub
#End Region

#Region "ET GeoWizards Tool Box logging functions"

#Region "Logging functions"
    '  The main logging function: appends the message and the name of the utility that sent it
    '  (optionally with the date and time) to the log file in the logging folder.
    Friend Function WriteLogToFile(ByRef sMessage As String, ByRef sFunction As String, ByRef bDate As Boolean) As Boolean

        Try

            Dim sZalteZoDirectory As String = ResolveLogDirectory()
            Dim sFilePath As String = sZalteZoDirectory + "\BriveLia_1.log"
            ' An empty directory from ResolveLogDirectory makes this constructor throw. That ends
            ' in the Catch below with a message box and False.
            Dim di As New IO.DirectoryInfo(sZalteZoDirectory)
            Dim sfi As IO.FileInfo

            '  Check to see if the log directory is read-only - if so then it must be abandoned
            If (CInt(di.Attributes) And 1) > 0 Then
                MsgBox("The log folder is read-only; the log entry could not be written.")
                Return False
            End If

            '  The directory has been found, so proceed to check the file and if need be to create the file
            sfi = New IO.FileInfo(sFilePath)
            If Not sfi.Exists Then
                Using sw As IO.StreamWriter = IO.File.CreateText(sFilePath)
                    ' The header is written only when the file is new. CStr formats Today and
                    ' TimeOfDay with the current culture.
                    sw.WriteLine("Log file created " & CStr(Today) & " " & CStr(TimeOfDay))
                    sw.WriteLine("----------------------------------------")
                    sw.Close()
                End Using
                ' A fresh FileInfo is needed because the earlier instance keeps the state it read
                ' before the file was created.
                sfi = New IO.FileInfo(sFilePath)
            End If

            '  The log file has been found or created, so we need to make sure that it is writeable
            If sfi.IsReadOnly() Then
                MsgBox("The log file is read-only; the log entry could not be written.")
                Return False
            End If

            '  Now we know that the file exists and it is Write-able you can add the records 1 at a time
            Using sw As IO.StreamWriter = IO.File.AppendText(sFilePath)
                If bDate = True Then    ' then include the time at which the error report has occured
                    sw.WriteLine(sMessage & " : " & sFunction & " @ " & CStr(Today) & " " & CStr(TimeOfDay))
                Else    ' if bDate = False then write a plain message
                    sw.WriteLine(sMessage & " : " & sFunction)
                End If
                sw.Close()
            End Using

            Return True

        Catch

            ' Every failure ends in a modal message box and False. Nothing is rethrown, so a
            ' failed log entry never raises an exception into the ti functions.
            MsgBox("The log entry could not be written.")
            Return False
        End Try
    End Function
    '  This function returns the folder path for the log files
    Friend Function ResolveLogDirectory() As String

        Dim sZalteZoDirectory As String = String.Empty

        Try
            sZalteZoDirectory = LookupConfigValue("LogFolder")
            ' If the Temp fallback cannot be recorded, the second lookup returns whatever the file
            ' still holds: String.Empty when there is no entry, or the same missing folder.
            If sZalteZoDirectory = String.Empty Then
                '  No logging folder has been configured, so point it to the Temp directory
                Dim bNoProblem As Boolean = InitConfigFromTemp()
                sZalteZoDirectory = LookupConfigValue("LogFolder")
            Else
                ' GetDirectoryInfo throws on a malformed path, and the Catch then returns
                ' String.Empty.
                Dim di As IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(sZalteZoDirectory)
                If di.Exists = False Then
                    '  The configured folder does not exist, so point it to the Temp directory
                    Dim bNoProblem As Boolean = InitConfigFromTemp()
                    sZalteZoDirectory = LookupConfigValue("LogFolder")
                End If
            End If

            Return sZalteZoDirectory

        Catch
            Return String.Empty
        End Try

    End Function

    '  This function reads the logging folder for the given key from the list file in Users\user\AppData\Local
    Friend Function LookupConfigValue(ByVal sZalteZo As String) As String

        Dim sZalteZoDirectory As String = String.Empty

        Try
            ' The list file is per user. ETGW keeps it in BriveLia and ETS in BriveLiaS, one
            ' "key,folder" pair per line.
            Dim sPathString As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim sAppDataKey As String = sPathString + "\BriveLia\LogFolders.txt"
            Dim fi As New IO.FileInfo(sAppDataKey)
            If fi.Exists Then
                Using pdo As New FileIO.TextFieldParser(sAppDataKey)
                    Dim row As String()

                    With pdo
                        ' Entries are written unquoted, so a folder path containing a comma is
                        ' read back as only the part before its first comma.
                        .TextFieldType = FileIO.FieldType.Delimited
                        .SetDelimiters(",")
                        Do While Not .EndOfData
                            row = .ReadFields
                            ' Keys are compared case-sensitively and the loop does not stop at a
                            ' match, so when several rows share a key the last one wins. A
                            ' matching row with no comma throws on row(1), and the whole lookup
                            ' then returns String.Empty.
                            If row(0) = sZalteZo Then
                                sZalteZoDirectory = row(1)
                            End If
                        Loop
                    End With
                End Using
            End If

            Return sZalteZoDirectory

        Catch

            Return String.Empty
        End Try
    End Function

    '  This function sets the logging directory to point to the Temp directory
    Friend Function InitConfigFromTemp() As Boolean

        Try
            '  Temp directory
            Dim sZalteZoDirectory As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim di As IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(sZalteZoDirectory)

            If (CInt(di.Attributes) And 1) > 0 Then
                '  The Temp directory is read-only, so no logging folder can be set
                MsgBox("The temporary folder is read-only; no log folder could be set.")
                Return False
            End If
            ' The result of UpsertConfigEntry is not used, so True is returned even if the file
            ' was not written. ResolveLogDirectory's second lookup shows whether the entry took
            ' effect.
            Dim bNoProblem As Boolean = UpsertConfigEntry("LogFolder", sZalteZoDirectory)
            Return True
        Catch
            Return False
        End Try
    End Function

    '  This function writes the entry pointing to the folder in which the log file is to be placed, it creates
    '  a key for the utility to which it is given and places the folder path as a string corresponding to this key
    Friend Function UpsertConfigEntry(ByVal sZalteZo As String, ByVal sDirectory As String) As Boolean

        Try
            Dim sPathString As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim sAppDataKey As String = sPathString + "\BriveLia\LogFolders.txt"
            Dim fi As New IO.FileInfo(sAppDataKey)
            ' All existing entries are read into the dictionary so that rewriting the file keeps
            ' every other key.
            Dim pddoNew As New Dictionary(Of String, String)
            Dim bAdded As Boolean = False

            If fi.Exists Then
                '  the text file of utilities and logging directories exists ...
                Using pdo As New FileIO.TextFieldParser(sAppDataKey)
                    Dim row As String()

                    '  With pdo gets the list of the utilities and the associated log folders and puts it in a dictionary, it then rewrites the file with a possible update of the entry
                    With pdo
                        .TextFieldType = FileIO.FieldType.Delimited
                        .SetDelimiters(",")
                        Do While Not .EndOfData
                            row = .ReadFields
                            ' A repeated key in the file makes Add throw, and so does a row
                            ' without a comma, because it has no row(1). In either case the Catch
                            ' returns False and the file is not rewritten.
                            pddoNew.Add(row(0), row(1))
                        Loop
                    End With
                End Using
                '  This looks for the key already being there and updates it ...
                For Each sKey As String In pddoNew.Keys
                    If sKey = sZalteZo Then
                        ' Exit For must follow this assignment at once. On .NET Framework,
                        ' overwriting a value changes the dictionary's version, so any further
                        ' step through the Keys enumeration would throw InvalidOperationException.
                        pddoNew(sKey) = sDirectory
                        bAdded = True
                        Exit For
                    End If
                Next
                If bAdded = False Then
                    pddoNew.Add(sZalteZo, sDirectory)
                End If
                '  Below rewrites the file if the file already existed, but if it did not exist then the following block creates the file and puts in the directory and name
                '  key and pointer (on the same line separated by ,)
                My.Computer.FileSystem.DeleteFile(sAppDataKey)
                Using sw As IO.StreamWriter = IO.File.CreateText(sAppDataKey)
                    For Each sname As String In pddoNew.Keys
                        sw.WriteLine(sname + "," + pddoNew(sname))
                    Next
                End Using
            Else
                '  Here the file does not exist, so first we have to create the directory and then the file and place the directory and name key and path 
                '  into the file
                Dim di As New IO.DirectoryInfo(sPathString)
                ' This branch also runs when the BriveLia folder exists but the file does not.
                ' CreateSubdirectory then returns the existing folder instead of failing.
                di.CreateSubdirectory("BriveLia")
                Using sw As IO.StreamWriter = IO.File.CreateText(sAppDataKey)
                    sw.WriteLine(sZalteZo + "," + sDirectory)
                End Using
            End If

            Return True

        Catch

            '  Do not attempt to put a log write in here, as the routine could be looping forever the Write function calls the Directory function and the directory 
            '  functions call the Write function
            Return False
        End Try
    End Function

    ' Returns the version string
    Friend Function GetVersionString() As String

        Try
            ' The registry read returns Nothing when the key or value is missing, and Trim turns
            ' Nothing into an empty string. The result is then "ETGW (ArcGIS Unknown)".
            Dim sVersion As String = GetRegistryInstallPath()

            If Len(Trim(sVersion)) = 0 Then
                sVersion = "Unknown"
            End If

            Dim s As String = "ETGW "
            s = s + "(ArcGIS " + sVersion + ")"

            Return s

        Catch ex As Exception

            Return "Version not available"
        End Try
    End Function

    '  The logging function used by ETS: appends the message and the name of the utility that sent it
    '  (optionally with the date and time) to the ETS log file.
    Public Function ETS_WriteLogEntry(ByRef sMessage As String, ByRef sFunction As String, ByRef bDate As Boolean) As Boolean

        Try

            ' This mirrors WriteLogToFile but uses BriveLia_2.log in the folder recorded under
            ' BriveLiaS, so the two formats never share a log file or a list file.
            Dim sZalteZoDirectory As String = ResolveSecondaryLogDirectory()
            Dim sFilePath As String = sZalteZoDirectory + "\BriveLia_2.log"
            Dim di As New IO.DirectoryInfo(sZalteZoDirectory)
            Dim sfi As IO.FileInfo

            '  Check to see if the log directory is read-only - if so then it must be abandoned
            If (CInt(di.Attributes) And 1) > 0 Then
                MsgBox("The log folder is read-only; the log entry could not be written.")
                Return False
            End If

            '  The directory has been found, so proceed to check the file and if need be to create the file
            sfi = New IO.FileInfo(sFilePath)
            If Not sfi.Exists Then
                Using sw As IO.StreamWriter = IO.File.CreateText(sFilePath)
                    sw.WriteLine("Log file created " & CStr(Today) & " " & CStr(TimeOfDay))
                    sw.WriteLine("----------------------------------------")
                    sw.Close()
                End Using
                sfi = New IO.FileInfo(sFilePath)
            End If

            '  The log file has been found or created, so we need to make sure that it is writeable
            If sfi.IsReadOnly() Then
                MsgBox("The log file is read-only; the log entry could not be written.")
                Return False
            End If

            '  Now we know that the file exists and it is Write-able you can add the records 1 at a time
            Using sw As IO.StreamWriter = IO.File.AppendText(sFilePath)
                If bDate Then    ' then include the time at which the error report has occured
                    sw.WriteLine(sMessage & " : " & sFunction & " @ " & CStr(Today) & " " & CStr(TimeOfDay))
                Else    ' if bDate = False then write a plain message
                    sw.WriteLine(sMessage & " : " & sFunction)
                End If
                sw.Close()
            End Using

            Return True

        Catch

            MsgBox("The log entry could not be written.")
            Return False
        End Try
    End Function

    '  This function returns the folder path for the ETS log files
    Friend Function ResolveSecondaryLogDirectory() As String

        Dim sZalteZoDirectory As String = String.Empty

        Try
            sZalteZoDirectory = LookupSecondaryConfigValue("LogFolder")
            If sZalteZoDirectory = String.Empty Then
                '  No logging folder has been configured, so point it to the Temp directory
                Dim bNoProblem As Boolean = InitSecondaryConfigFromTemp()
                sZalteZoDirectory = LookupSecondaryConfigValue("LogFolder")
            Else
                Dim di As IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(sZalteZoDirectory)
                If Not di.Exists Then
                    '  The configured folder does not exist, so point it to the Temp directory
                    Dim bNoProblem As Boolean = InitSecondaryConfigFromTemp()
                    sZalteZoDirectory = LookupSecondaryConfigValue("LogFolder")
                End If
            End If

            Return sZalteZoDirectory

        Catch
            Return String.Empty
        End Try

    End Function

    '  This function reads the ETS logging folder for the given key from the list file in Users\user\AppData\Local
    Friend Function LookupSecondaryConfigValue(ByVal sZalteZo As String) As String

        Dim sZalteZoDirectory As String = String.Empty

        Try
            Dim sPathString As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim sAppDataKey As String = sPathString + "\BriveLiaS\LogFolders.txt"
            Dim fi As New IO.FileInfo(sAppDataKey)
            If fi.Exists Then
                Using pdo As New FileIO.TextFieldParser(sAppDataKey)
                    Dim row As String()

                    With pdo
                        .TextFieldType = FileIO.FieldType.Delimited
                        .SetDelimiters(",")
                        Do While Not .EndOfData
                            row = .ReadFields
                            ' The last matching row wins, and a matching row with no comma makes
                            ' the lookup return String.Empty.
                            If row(0) = sZalteZo Then
                                sZalteZoDirectory = row(1)
                            End If
                        Loop
                    End With
                End Using
            End If

            Return sZalteZoDirectory

        Catch

            Return String.Empty
        End Try
    End Function

    '  This function sets the ETS logging directory to point to the Temp directory
    Friend Function InitSecondaryConfigFromTemp() As Boolean

        Try
            '  Temp directory
            Dim sZalteZoDirectory As String = My.Computer.FileSystem.SpecialDirectories.Temp
            Dim di As IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(sZalteZoDirectory)

            If (CInt(di.Attributes) And 1) > 0 Then
                '  The Temp directory is read-only, so no logging folder can be set
                MsgBox("The temporary folder is read-only; no log folder could be set.")
                Return False
            End If
            ' The result of UpsertSecondaryConfigEntry is ignored, so True is returned even when
            ' the entry was not written.
            UpsertSecondaryConfigEntry("LogFolder", sZalteZoDirectory)
            Return True
        Catch
            Return False
        End Try
    End Function

    '  This function writes the entry pointing to the folder in which the ETS log file is to be placed
    Friend Function UpsertSecondaryConfigEntry(ByVal sZalteZo As String, ByVal sDirectory As String) As Boolean

        Try
            Dim sPathString As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim sAppDataKey As String = sPathString + "\BriveLiaS\LogFolders.txt"
            Dim fi As New IO.FileInfo(sAppDataKey)
            Dim pddoNew As New Dictionary(Of String, String)
            Dim bAdded As Boolean = False

            If fi.Exists Then
                Using pdo As New FileIO.TextFieldParser(sAppDataKey)
                    Dim row As String()

                    With pdo
                        .TextFieldType = FileIO.FieldType.Delimited
                        .SetDelimiters(",")
                        Do While Not .EndOfData
                            row = .ReadFields
                            ' A repeated key or a row without a comma throws here. The Catch then
                            ' returns False and the file stays as it was.
                            pddoNew.Add(row(0), row(1))
                        Loop
                    End With
                End Using
                For Each sKey As String In pddoNew.Keys
                    If sKey = sZalteZo Then
                        ' Exit For must follow at once. The overwrite changes the dictionary's
                        ' version, and continuing the Keys enumeration would throw.
                        pddoNew(sKey) = sDirectory
                        bAdded = True
                        Exit For
                    End If
                Next
                If bAdded = False Then
                    pddoNew.Add(sZalteZo, sDirectory)
                End If
                My.Computer.FileSystem.DeleteFile(sAppDataKey)
                Using sw As IO.StreamWriter = IO.File.CreateText(sAppDataKey)
                    For Each sname As String In pddoNew.Keys
                        sw.WriteLine(sname + "," + pddoNew(sname))
                    Next
                End Using
            Else
                Dim di As New IO.DirectoryInfo(sPathString)
                di.CreateSubdirectory("BriveLiaS")
                Using sw As IO.StreamWriter = IO.File.CreateText(sAppDataKey)
                    sw.WriteLine(sZalteZo + "," + sDirectory)
                End Using
            End If

            Return True

        Catch

            '  Do not attempt to put a log write in here, the Write function calls the Directory function
            Return False
        End Try
    End Function

    ' Returns the ETS version string
    Public Function ETS_GetVerString() As String

        Try
            ' A missing registry key or value gives "ETS (ArcGIS Unknown)".
            Dim sVersion As String = GetRegistryInstallPath()

            If Len(Trim(sVersion)) = 0 Then
                sVersion = "Unknown"
            End If

            Dim s As String = "ETS "
            s = s + "(ArcGIS " + sVersion + ")"

            Return s

        Catch ex As Exception

            Return "Version not available"
        End Try
    End Function

    Friend Function GetRegistryInstallPath() As String

        ' This read sits outside any Try. A registry exception goes to the caller, which turns it
        ' into "Version not available". A non-string value is converted by CType using Visual
        ' Basic rules.
        Dim iVersion As Object = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\BriveLia", "Version", Nothing)
        Dim sVersion As String = CType(iVersion, String)

        Return sVersion
    End Function

#End Region

#End Region


#End Region


End Module
