' Runs TIN and polygon jobs as single public calls that each return an integer status. Each job
' optionally opens a progress window placed relative to a caller's window, creates a Tin (or, in
' one job, a clsTopology), loads input, exports a result, closes the window and returns the last
' status produced. Load and export steps report success with negative values, and later steps
' generally run only when the earlier one reported success, so the first failing code is what
' reaches the caller. Any exception is shown through showMessage with a resource caption and
' turned into 1000098. When progress is off, Nothing is passed wherever the window would go.
Imports App.DialogHelper
Imports App.ResourceLoader
Imports App.SharedDefinitions

Namespace JalneVik
Public Module runTIN
    ''' <summary>
    ''' The handle comes back as an Integer. It is used only when the caller passes a zero window
    ''' handle.
    ''' </summary>
    Private Declare Function GetDesktopWindow Lib "user32.dll" () As Integer

    ''' <summary>
    ''' Returns, through x1 and y1, the centre of window hW's rectangle shifted left by 153 and up
    ''' by 111. For example, a rectangle with Left 100, Right 900, Top 50 and Bottom 650 has its
    ''' centre at (500, 350), which gives x1 = 347 and y1 = 239.
    ''' </summary>
    Private Sub getTWLocation(ByVal hW As Integer, ByRef x1 As Integer, ByRef y1 As Integer)

        Dim xc As Integer
        Dim yc As Integer
        Dim nRet As Integer
        Dim rc As BoundsRect
        ' Gives rc a defined value before it is passed to GetWindowRect to be filled.
        rc = Nothing

        ' A zero handle falls back to the desktop window, so the position is then taken relative
        ' to the desktop.
        If hW = 0 Then
            hW = GetDesktopWindow()
        End If

        ' The return value goes into nRet but is not tested, so rc is used as it stands after the
        ' call.
        nRet = App.NativeMethods.GetWindowRect(hW, rc)
        ' The \ operator is integer division and drops the remainder, so an odd span loses half a
        ' unit: Left 0 and Right 801 give xc = 400.
        xc = (rc.Left + rc.Right) \ 2
        yc = (rc.Top + rc.Bottom) \ 2
        x1 = xc - 153
        y1 = yc - 111

    End Sub
    ''' <summary>
    ''' Builds a TIN from a binary input file and writes it out with writeTin. breakType picks the
    ''' loader: an empty or Nothing breakType uses LoadFile, and any other value goes to
    ''' LoadFromFileChecked together with resource string 55840. The result is the write status, the
    ''' load status if loading did not succeed, or 1000098 on an exception.
    ''' </summary>
    Public Function tiCreateESRITin(ByVal binFileName As String, ByVal sOutFName As String, ByVal dFuzzy As Double, ByVal breakType As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer

        Try
            ' This is the progress pattern used by every job. When bP is True, a frmRun is
            ' positioned by getTWLocation and titled from a resource. Otherwise tR stays Nothing
            ' and is passed as Nothing to the loaders and exporters. The later Close and Dispose
            ' are guarded by the same flag.
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(200322)
            End If

            oTin = New Tin

            ' In VB a Nothing string compares equal to String.Empty, so a missing breakType also
            ' takes the plain LoadFile path.
            If breakType = String.Empty Then
                nRet = oTin.LoadFile(binFileName, dFuzzy, tR)
            Else
                nRet = oTin.LoadFromFileChecked(binFileName, dFuzzy, getString(55840), breakType, tR)
            End If

            ' Any negative load result counts as success here. A zero or positive code skips
            ' writing and is returned unchanged.
            If nRet < 0 Then
                nRet = oTin.writeTin(sOutFName, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            ' ReleaseTopology runs whether or not the load succeeded, and its Boolean result is
            ' not inspected. GC.Collect then forces a collection before the status is returned.
            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiCreateESRITin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200381)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            ' The same 1000098 is used for caught exceptions in every job and for failed TIN loads
            ' in several of them, so a caller cannot tell those cases apart from the code alone.
            tiCreateESRITin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Loads the binary input with LoadFile and writes it back out with WriteFile rather than
    ''' writeTin. Success is tested as exactly -1 here, not as any negative value: a load returning
    ''' -2 would be returned without anything being written.
    ''' </summary>
    Public Function tiCreatePolygonZTin(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin
        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(13497)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)
            If nRet = -1 Then
                nRet = oTin.WriteFile(outBinName, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiCreatePolygonZTin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200412)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiCreatePolygonZTin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Reads an existing TIN by its full name and writes it to triFileName with WriteFile. No
    ''' tolerance is passed, because LoadWithProgress takes only the name and the progress window.
    ''' </summary>
    Public Function tiESRITin2PolygonZTin(ByVal sInTinFullName As String, ByVal triFileName As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim ret As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(13497)
            End If

            oTin = New Tin
            ' This load reports success as a Boolean rather than a code. A failed load returns
            ' 1000098 after the clean-up below.
            ret = oTin.LoadWithProgress(sInTinFullName, tR)

            If ret = True Then
                nRet = oTin.WriteFile(triFileName, tR)
            Else
                nRet = 1000098
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiESRITin2PolygonZTin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200451)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiESRITin2PolygonZTin = 1000098

        End Try

    End Function

    ''' <summary>
    ''' Like the other jobs, this one closes the progress window and releases topology before
    ''' returning.
    ''' </summary>
    Public Function tiPolygonZTin2ESRITin(ByVal binFileName As String, ByVal sOutTinName As String, _
                ByVal dFuzzy As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        ' Takes the same LoadFile then writeTin path as tiCreateESRITin with an empty breakType.
        ' It differs in its progress title and error caption, and in that no GC.Collect follows
        ' ReleaseTopology.
        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Try

            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(200494)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)
            If nRet < 0 Then
                nRet = oTin.writeTin(sOutTinName, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            tiPolygonZTin2ESRITin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200573)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiPolygonZTin2ESRITin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Loads the binary input with tolerance dFuzzy and, only when the load returns exactly -1,
    ''' exports a concave hull to outBinName. dDist is passed to ExportConcaveHull and nowhere else.
    ''' </summary>
    Public Function tiCreateConcaveHull(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, ByVal dDist As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(78152)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)

            If nRet = -1 Then
                nRet = oTin.ExportConcaveHull(dDist, outBinName, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiCreateConcaveHull = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200616)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiCreateConcaveHull = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Same load as tiCreateConcaveHull, followed by ExportMeshEdges with dDist and bHoles. A load
    ''' status other than -1 is returned without exporting.
    ''' </summary>
    Public Function tiCreateClusterPolygons(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, _
                    ByVal dDist As Double, ByVal bHoles As Boolean, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(78281)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)

            If nRet = -1 Then
                nRet = oTin.ExportMeshEdges(dDist, outBinName, bHoles, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiCreateClusterPolygons = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200655)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiCreateClusterPolygons = 1000098

        End Try

    End Function
    ''' <summary>
    ''' After an exact -1 from LoadFile, exports Voronoi cells. Note the argument order: the output
    ''' name comes before the buffer distance, unlike ExportConcaveHull, where the distance comes
    ''' first.
    ''' </summary>
    Public Function tiCreateThiessen(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, _
                    ByVal dBufferDist As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(78586)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)

            If nRet = -1 Then
                nRet = oTin.ExportVoronoiCells(outBinName, dBufferDist, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiCreateThiessen = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200616)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiCreateThiessen = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Loads through ImportFromFile with two resource strings and exports with ExportTriangles
    ''' using dAggTol. Any negative import status counts as success. The outer Try has only an empty
    ''' Finally, so errors are handled entirely by the inner Catch.
    ''' </summary>
    Public Function tiAggregatePolygons(ByVal binFileName As String, ByVal outBinName As String, _
                    ByVal dFuzzy As Double, ByVal dAggTol As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer
        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Try
            Dim nRet As Integer
            Dim bRetc As Boolean
            Dim oTin As Tin

            Try
                If bP = True Then
                    getTWLocation(hW, x1, y1)
                    tR = New frmRun
                    tR.Left = x1
                    tR.Top = y1
                    tR.titleText = getString(78719)
                End If

                oTin = New Tin

                ' The resource pair 195591 and 195322 is the same one used by tiCleanPolygonGaps
                ' and by the first branch of tiCreateCenterlines.
                nRet = oTin.ImportFromFile(binFileName, dFuzzy, getString(195591), getString(195322), tR)

                If nRet < 0 Then
                    nRet = oTin.ExportTriangles(outBinName, dAggTol, tR)
                End If

                If bP = True Then
                    tR.Close()
                    tR.Dispose()
                End If

                bRetc = oTin.ReleaseTopology
                GC.Collect()
                tiAggregatePolygons = nRet

            Catch ex As Exception

                Dim sMsg = ex.Message
                Dim sCap As String = getString(200702)
                Dim bDisplay As Boolean = False

                Call showMessage(sMsg, sCap, bDisplay)
                tiAggregatePolygons = 1000098

            End Try

        Finally

        End Try

    End Function
    ''' <summary>
    ''' sType is compared with resource strings 58136 and 58149 to choose between inside and outside
    ''' centerlines. If it matches neither, nothing is loaded or exported and nRet keeps its default
    ''' of 0, which is returned. ReleaseTopology is still called on the empty Tin.
    ''' </summary>
    Public Function tiCreateCenterlines(ByVal binFileName As String, ByVal outBinName As String, ByVal dFuzzy As Double, _
                 ByVal dMin As Double, ByVal dMax As Double, ByVal sType As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin
        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(78889)
            End If

            oTin = New Tin

            If sType = getString(58136) Then
                ' This branch and the next differ only in the third ImportFromFile argument
                ' (195591 here, 195596 there) and in the exporter called. Both pass dMin and dMax
                ' straight to the exporter.
                nRet = oTin.ImportFromFile(binFileName, dFuzzy, getString(195591), getString(195322), tR)
                If nRet = -1 Then
                    nRet = oTin.ExportCenterlinesInside(outBinName, dMin, dMax, tR)
                End If
            ElseIf sType = getString(58149) Then
                nRet = oTin.ImportFromFile(binFileName, dFuzzy, getString(195596), getString(195322), tR)
                If nRet = -1 Then
                    nRet = oTin.ExportCenterlinesOutside(outBinName, dMin, dMax, tR)
                End If
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiCreateCenterlines = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200739)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiCreateCenterlines = 1000098

        Finally

        End Try

    End Function
    ''' <summary>
    ''' Builds polygons with clsTopology instead of Tin, as a chain of four steps. createTopology
    ''' counts any negative value as success, while the three later steps require exactly -1. This
    ''' job calls neither ReleaseTopology nor GC.Collect. nRet starts at 0.
    ''' </summary>
    Public Function tiBuildPolygonsP(ByVal binFileName As String, ByVal outBinName As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        Dim tR As frmRun
        Dim nRet As Integer = 0
        tR = Nothing
        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(79057)
            End If

            Dim top As clsTopology
            top = New clsTopology

            nRet = top.createTopology(binFileName, tR)

            ' Trace: createTopology returns -1, removeDangles returns -1, constructPolygons
            ' returns -1, and then the createPolygons status is returned. If removeDangles
            ' returned 5 instead, 5 would be returned and no polygons would be written.
            If nRet < 0 Then
                nRet = top.removeDangles(tR)
                If nRet = -1 Then
                    nRet = top.constructPolygons(tR)
                    If nRet = -1 Then
                        nRet = top.createPolygons(outBinName, tR)
                    End If

                End If

            End If
            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            tiBuildPolygonsP = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200778)
            Dim bDisplay As Boolean = False
            Call showMessage(sMsg, sCap, bDisplay)
            tiBuildPolygonsP = 1000098

        End Try
    End Function
    ''' <summary>
    ''' Loads with LoadFromFiles using dTol and resource strings 55840 and 195322, then writes the
    ''' built polygons with ExportBuiltPolygons. It shares its progress title and error caption with
    ''' tiBuildPolygonsP.
    ''' </summary>
    Public Function tiBuildPolygonsN(ByVal binFileName As String, ByVal outBinName As String, ByVal dTol As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(79057)
            End If

            oTin = New Tin

            nRet = oTin.LoadFromFiles(binFileName, dTol, getString(55840), getString(195322), tR)

            If nRet < 0 Then
                nRet = oTin.ExportBuiltPolygons(outBinName, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiBuildPolygonsN = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200778)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiBuildPolygonsN = 1000098

        Finally

        End Try

    End Function
    ''' <summary>
    ''' dTol is used as the import tolerance through the same ImportFromFile call and resource pair
    ''' as tiAggregatePolygons. The result is written with ExportMesh only when the import returns
    ''' exactly -1.
    ''' </summary>
    Public Function tiCleanPolygonGaps(ByVal binFileName As String, ByVal outBinName As String, ByVal dTol As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(79589)
            End If

            oTin = New Tin

            nRet = oTin.ImportFromFile(binFileName, dTol, getString(195591), getString(195322), tR)

            If nRet = -1 Then
                nRet = oTin.ExportMesh(outBinName, tR)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiCleanPolygonGaps = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200702)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiCleanPolygonGaps = 1000098

        Finally

        End Try

    End Function
    ''' <summary>
    ''' Loads an existing TIN by name, adds features from binFileName with the loader chosen by
    ''' breakType, recomputes the convex hull, and writes the result with writeTin. A failed stage
    ''' shows a message, but execution still reaches the later checks, so one failure can produce
    ''' several messages.
    ''' </summary>
    Public Function tiModifyESRITin(ByVal sInTinFullName As String, ByVal binFileName As String, ByVal sOutFName As String,
                ByVal dFuzzy As Double, ByVal breakType As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim ret As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(200811)
            End If

            oTin = New Tin
            ret = oTin.LoadWithProgress(sInTinFullName, tR)

            If ret = True Then
                ' An empty breakType uses LoadFileInBounds. Otherwise breakType must equal
                ' resource string 195322 or 195493 to pick a loader. If it matches neither, nRet
                ' stays 0.
                If breakType = String.Empty Then
                    nRet = oTin.LoadFileInBounds(binFileName, dFuzzy, tR)
                ElseIf breakType = getString(195322) Then
                    nRet = oTin.LoadFromFileFiltered(binFileName, dFuzzy, getString(55840), breakType, tR)
                ElseIf breakType = getString(195493) Then
                    nRet = oTin.LoadWithTempFile(binFileName, dFuzzy, getString(55840), breakType, tR)
                End If

            Else
                ' nRet is still 0 on this path, so both checks below also fail. The user sees this
                ' message, then 200940, then 201011, and the job returns 0. The same cascade
                ' follows when breakType matches none of the three loaders.
                Dim sMsg As String = getString(200872)
                Dim sCap As String = getString(200909)
                Dim bDisplay As Boolean = False

                showMessage(sMsg, sCap, bDisplay)
            End If

            If nRet < 0 Then
                ' ComputeConvexHull takes no progress window. Its status must also be negative for
                ' the write to go ahead.
                nRet = oTin.ComputeConvexHull()
            Else
                Dim sMsg As String = getString(200940)
                Dim sCap As String = getString(200909)
                Dim bDisplay As Boolean = False

                showMessage(sMsg, sCap, bDisplay)
            End If

            If nRet < 0 Then
                nRet = oTin.writeTin(sOutFName, tR)
            Else
                Dim sMsg As String = getString(201011)
                Dim sCap As String = getString(200909)
                Dim bDisplay As Boolean = False

                showMessage(sMsg, sCap, bDisplay)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiModifyESRITin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200909)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiModifyESRITin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Loads a TIN from a binary file with dFuzzy, adds the features from binFileNameFC with
    ''' LoadFileInBounds and dFuzzy1, recomputes the convex hull, and writes the result with
    ''' WriteFile. Unlike tiModifyESRITin, the starting surface comes from LoadFile rather than
    ''' LoadWithProgress.
    ''' </summary>
    Public Function tiModifyPolygonZTin(ByVal binFileNameTin As String, ByVal binFileNameFC As String,
                    ByVal triFileName As String, ByVal dFuzzy As Double, ByVal dFuzzy1 As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(201054)
            End If

            oTin = New Tin
            nRet = oTin.LoadFile(binFileNameTin, dFuzzy, tR)

            ' Trace: if LoadFile returns 3, the second load is skipped, messages 200940 and 201011
            ' are both shown, and 3 is returned.
            If nRet < 0 Then
                nRet = oTin.LoadFileInBounds(binFileNameFC, dFuzzy1, tR)
            End If

            If nRet < 0 Then
                nRet = oTin.ComputeConvexHull()
            Else
                Dim sMsg As String = getString(200940)
                Dim sCap As String = getString(201123)
                Dim bDisplay As Boolean = False

                showMessage(sMsg, sCap, bDisplay)
            End If

            If nRet < 0 Then
                nRet = oTin.WriteFile(triFileName, tR)
            Else
                Dim sMsg As String = getString(201011)
                Dim sCap As String = getString(201123)
                Dim bDisplay As Boolean = False

                showMessage(sMsg, sCap, bDisplay)
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiModifyPolygonZTin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(201123)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiModifyPolygonZTin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Exports facets from an existing TIN with bPeaks and bNoFlat both False. A failed
    ''' LoadWithProgress gives 1000098 without any export.
    ''' </summary>
    Public Function tiNodesFromESRITin(ByVal sInTinFullName As String, ByVal outFileName As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim ret As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(201162)
            End If

            oTin = New Tin
            ret = oTin.LoadWithProgress(sInTinFullName, tR)

            Dim bPeaks As Boolean = False
            Dim bNoFlat As Boolean = False

            If ret = True Then
                nRet = oTin.ExportFacets(outFileName, bPeaks, bNoFlat, tR)
            Else
                nRet = 1000098
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiNodesFromESRITin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200451)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiNodesFromESRITin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Same facet export as tiNodesFromESRITin, with both flags False, but the surface is loaded
    ''' from a binary file with tolerance dFuzzy.
    ''' </summary>
    Public Function tiNodesFromPolygonZTin(ByVal binFileName As String, ByVal outFileName As String, ByVal dFuzzy As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(201227)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)

            Dim bPeaks As Boolean = False
            Dim bNoFlat As Boolean = False

            ' A non-negative load result is not returned. It is replaced by 1000098, after the
            ' progress window is closed and topology released.
            If nRet < 0 Then
                nRet = oTin.ExportFacets(outFileName, bPeaks, bNoFlat, tR)
            Else
                nRet = 1000098
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiNodesFromPolygonZTin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(201300)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiNodesFromPolygonZTin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' The same export as the node jobs, with bPeaks set to True and bNoFlat taken from the caller.
    ''' </summary>
    Public Function tiPeaksAndSinksFromESRITin(ByVal sInTinFullName As String, ByVal outFileName As String, ByVal bNoFlat As Boolean, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim ret As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(201345)
            End If

            oTin = New Tin
            ret = oTin.LoadWithProgress(sInTinFullName, tR)

            Dim bPeaks As Boolean = True

            If ret = True Then
                nRet = oTin.ExportFacets(outFileName, bPeaks, bNoFlat, tR)
            Else
                nRet = 1000098
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiPeaksAndSinksFromESRITin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200451)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiPeaksAndSinksFromESRITin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Binary-file counterpart of tiPeaksAndSinksFromESRITin. It loads with LoadFile and dFuzzy,
    ''' and any negative status allows the export.
    ''' </summary>
    Public Function tiPeaksAndSinksFromPolygonZTin(ByVal binFileName As String, ByVal outFileName As String,
                    ByVal dFuzzy As Double, ByVal bNoFlat As Boolean, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(201345)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)

            Dim bPeaks As Boolean = True

            If nRet < 0 Then
                nRet = oTin.ExportFacets(outFileName, bPeaks, bNoFlat, tR)
            Else
                nRet = 1000098
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiPeaksAndSinksFromPolygonZTin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200451)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiPeaksAndSinksFromPolygonZTin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' sOption is passed to ExportEdges unchanged. A failed TIN load returns 1000098.
    ''' </summary>
    Public Function tiEdgesFromESRITin(ByVal sInTinFullName As String, ByVal outFileName As String, ByVal sOption As String, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim ret As Boolean
        Dim oTin As Tin

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(201424)
            End If

            oTin = New Tin
            ret = oTin.LoadWithProgress(sInTinFullName, tR)

            If ret = True Then
                nRet = oTin.ExportEdges(outFileName, sOption, tR)
            Else
                nRet = 1000098
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiEdgesFromESRITin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(200451)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiEdgesFromESRITin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Unlike tiEdgesFromESRITin, the caller cannot choose the option: sOption is fixed to resource
    ''' string 111004 before ExportEdges is called.
    ''' </summary>
    Public Function tiEdgesFromPolygonZTin(ByVal binFileName As String, ByVal outFileName As String, ByVal dFuzzy As Double, ByVal bP As Boolean, ByVal hW As Integer) As Integer

        Dim tR As frmRun = Nothing
        Dim x1 As Integer
        Dim y1 As Integer
        Dim nRet As Integer
        Dim bRetc As Boolean
        Dim oTin As Tin, sOption As String

        Try
            If bP = True Then
                getTWLocation(hW, x1, y1)
                tR = New frmRun
                tR.Left = x1
                tR.Top = y1
                tR.titleText = getString(201489)
            End If

            oTin = New Tin

            nRet = oTin.LoadFile(binFileName, dFuzzy, tR)

            If nRet < 0 Then
                sOption = getString(111004)
                nRet = oTin.ExportEdges(outFileName, sOption, tR)
            Else
                nRet = 1000098
            End If

            If bP = True Then
                tR.Close()
                tR.Dispose()
            End If

            bRetc = oTin.ReleaseTopology
            GC.Collect()
            tiEdgesFromPolygonZTin = nRet

        Catch ex As Exception

            Dim sMsg = ex.Message
            Dim sCap As String = getString(201562)
            Dim bDisplay As Boolean = False

            Call showMessage(sMsg, sCap, bDisplay)
            tiEdgesFromPolygonZTin = 1000098

        End Try

    End Function
    ''' <summary>
    ''' Copies nlen into dRef and sets nFactor to 10 raised to (digit count minus 2) for values of
    ''' three or more digits, and to 1 otherwise. Examples: 7 gives 1, 99 gives 1, 150 gives 10, and
    ''' 45678 gives 1000. nlen itself is not changed.
    ''' </summary>
    Friend Sub GetMagnitudeDivisor(ByRef nlen As Integer, ByRef dRef As Integer, ByRef nFactor As Integer)

        dRef = nlen
        ' For nlen = 0, Log10 returns negative infinity, and for a negative nlen it returns NaN.
        ' In both cases the test below is False, so nFactor becomes 1.
        Dim d As Double = Math.Floor(Math.Log10(nlen))
        If d > 1 Then
            ' For the largest Integer, 2147483647, d is 9 and the factor is 10^8, which CInt
            ' converts without overflow.
            nFactor = CInt(10 ^ (d - 1))
        Else
            nFactor = 1
        End If

    End Sub
End Module
End Namespace
