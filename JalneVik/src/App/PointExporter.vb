' Exports the vertices of a feature class to a binary file of X, Y, Z records, which follow a
' 40-byte extent header. ETM_WritePointCoords reads all features through a cursor. Where needed it
' projects and densifies each shape, then picks a Z for each vertex from the geometry, from zero
' or from an attribute field. It writes the records itself or, for each part of a curve, through
' ETM_WritePointColl. A running vertex count becomes the return value, and when KeyTable reports
' no registration it stops the export once the count passes the limit aP. Progress and
' cancellation use the dialog objects opened by AppPaths.ShowProgressDialog and closed in the
' Finally block.
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.SystemUI

Imports System.IO

Namespace App

Module PointExporter
    ''' <summary>
    ''' Zero is used as the Z fallback for null, missing or suppressed heights and as the deviation
    ''' argument to Densify. It is a Double, so writing it as a Single Z converts it.
    ''' </summary>
    Private Const p_zero As Double = 0

    Private pi_ As Double = 4 * Math.Atan(1)
    Private Const maxPositive As Single = 2147483647    ']] as 2^32-1, 2^31-1

    ''' <summary>
    ''' Its field order and types, two Doubles then a Single, match the 20-byte point record that
    ''' the export writes.
    ''' </summary>
    Public Structure pointStruct
        Public x As Double      ']] X coordinate
        Public y As Double      ']] Y coordinate
        Public Z As Single      ']] Z value
    End Structure

    Public Structure point2dStruct
        Public x As Double      ']] X coordinate
        Public y As Double      ']] Y coordinate
    End Structure

    Public Structure pointTypeStruct
        Public x As Double      ']] X coordinate
        Public y As Double      ']] Y coordinate
        Public Kind As Short    ']] mode
    End Structure

    ''' <summary>
    ''' Appends one 20-byte record per point of pColl in index order: X and Y as Double, then Z as
    ''' Single. When bZZ is False, every point gets the caller's zVal, the feature's attribute
    ''' height. When bZZ is True, Z is zero under bZzero, otherwise the point's own Z if
    ''' GeometryHelper.HasZ accepts it, otherwise zero. zVal is ByVal, so changes here never reach
    ''' the caller. An exception is shown in a dialog and swallowed, so the caller goes on with the
    ''' next part. A 4-point ring, for example, adds 80 bytes.
    ''' </summary>
    Public Sub ETM_WritePointColl(ByRef pColl As IPointCollection, ByVal bZZ As Boolean, ByVal bZzero As Boolean, ByVal zVal As Single, ByRef binWriter As BinaryWriter)

        Dim wr_Code As Integer
        Dim pt As IPoint

        Try
            wr_Code = pColl.PointCount
            For i As Integer = 0 To wr_Code - 1
                pt = pColl.Point(i)
                If bZZ Then
                    If bZzero Then
                        zVal = p_zero
                    ElseIf GeometryHelper.HasZ(pt, True) Then
                        ' pt.Z is a Double and is narrowed to Single when stored.
                        zVal = pt.Z
                    Else
                        zVal = 0
                    End If
                End If
                ']] write the pointData
                binWriter.Write(pt.x) ']] X
                binWriter.Write(pt.y) ']] Y
                binWriter.Write(zVal) ']] Z
            Next
        Catch ex As Exception
            DialogHelper.ShowError(Err.Description & NativeMethods.GetNewLine(), ResourceLoader.GetString(130931), False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes outFName and returns the number of vertices counted and written. It returns 0 when
    ''' the height field elfN is not found and -1 after a cancel. It returns -99 when the vertex
    ''' limit aP is passed, which also sets sMessage, or when an exception occurs. A non-Nothing
    ''' tSpRef projects the extent and every shape. A dDensify above zero caps segment length on
    ''' curves. sTit titles the progress dialog. FileMode.Create replaces any existing file of that
    ''' name.
    ''' </summary>
    Public Function ETM_WritePointCoords(ByVal pInFeatureClass As IFeatureClass, ByVal outFName As String, _
                                ByVal elfN As String, ByRef tSpRef As ESRI.ArcGIS.Geometry.ISpatialReference, _
                                ByVal dDensify As Double, ByVal aP As Long, _
                                ByVal sTit As String, ByRef sMessage As String) As Integer

        Dim bZZ, bZzero As Boolean
        Dim i As Integer
        Dim c As Integer
        Dim iCD As Integer
        Dim elF As Single
        Dim pColl As IPointCollection
        Dim pFe As IFeature
        Dim pFC As IFeatureCursor = Nothing
        Dim pF As IGeometry
        Dim GeC As IGeometryCollection = Nothing
        Dim kPC As Integer
        Dim geoCnt As Integer
        Dim pPt As IPoint
        Dim pPc As ESRI.ArcGIS.Geometry.IPolycurve2
        Dim pPygn As IPolygon
        Dim pProgD As IProgressDialog2 = Nothing
        Dim pStepPr As ESRI.ArcGIS.esriSystem.IStepProgressor = Nothing
        Dim pTrkC As ESRI.ArcGIS.esriSystem.ITrackCancel = Nothing
        Dim bC As Boolean
        Dim binWriter As BinaryWriter = Nothing

        Dim fNum As Integer
        Dim cCnt As Boolean
        Dim pPtC As Integer
        Dim i2 As Integer

        Try
            ']] write Box-Extent specs
            iCD = 0
            Dim geoDS As IGeoDataset = pInFeatureClass
            ' Projecting a clone leaves the envelope returned by Extent unchanged.
            Dim pEnv As IEnvelope = CType(CType(geoDS.Extent, ESRI.ArcGIS.esriSystem.IClone).Clone(), IEnvelope)
            If Not tSpRef Is Nothing Then
                pEnv.Project(tSpRef)
            End If
            Dim pEPt1 As IPoint = pEnv.LowerLeft
            Dim pEPt2 As IPoint = pEnv.UpperRight
            ' The header holds minx, miny as Double, minz as Single, then maxx, maxy as Double and
            ' maxz as Single (40 bytes). It uses the corners of the layer extent, which is projected
            ' as a whole when tSpRef is set.
            Dim minx As Double = pEPt1.X
            Dim miny As Double = pEPt1.Y
            Dim minz As Single = pEPt1.Z
            Dim maxx As Double = pEPt2.X
            Dim maxy As Double = pEPt2.Y
            Dim maxz As Single = pEPt2.Z

            ']] prepare writing the coordinate-values
            If elfN = ResourceLoader.GetString(130968) Then

                ' An elfN equal to the first resource string takes each vertex's stored Z, and the
                ' second forces every Z to zero. Any other value is treated as a field name whose
                ' value becomes the Z of all vertices of a feature.
                bZZ = True

            ElseIf elfN = ResourceLoader.GetString(65553) Then

                bZZ = True
                bZzero = True
                elF = p_zero

            Else

                bZZ = False

            End If

            If Not bZZ Then
                ']] check if the desired infield is present
                i = pInFeatureClass.FindField(elfN)
                If i < 0 Then
                    DialogHelper.ShowError(ResourceLoader.GetString(131003), ResourceLoader.GetString(131064), False)
                    ETM_WritePointCoords = 0
                    Exit Function
                End If
            End If

            ']] Show the Progress dialog.
            c = pInFeatureClass.FeatureCount(Nothing)
            ' Progress updates and cancel checks run once every kPC features. With kPC = 50 they
            ' run at features 0, 50, 100 and so on.
            kPC = NativeMethods.GetStepSize(c)
            cCnt = True

            ' When IsRegistered returns False, each branch stops once the running vertex count iCD
            ' exceeds aP.
            cCnt = KeyTable.IsRegistered()

            ' bC starts as the dialog helper's result and is set False only on cancel. If it
            ' starts False, the run ends on the cancel path with -1.
            bC = AppPaths.ShowProgressDialog(pProgD, pStepPr, pTrkC, c, kPC, sTit, ResourceLoader.GetString(131105), True)

            ']] open the output file
            binWriter = New BinaryWriter(File.Open(outFName, FileMode.Create))

            '']] write Box-Extent specs
            binWriter.Write(minx)
            binWriter.Write(miny)
            binWriter.Write(minz)
            binWriter.Write(maxx)
            binWriter.Write(maxy)
            binWriter.Write(maxz)

            ' iD counts features read, empty ones included, and drives the progress position. iCD
            ' counts vertices across all features and becomes the return value.
            Dim iD As Integer = 0
            fNum = 0

            i2 = 0

            ' The branch follows the geometry type name of the feature class. A name that matches
            ' no case writes only the header and returns 0.
            Select Case NativeMethods.GetGeometryTypeName(pInFeatureClass)

                Case ResourceLoader.GetString(9171)

                    ' This is a non-recycling cursor over all features, with no filter. It is
                    ' released in the Finally block.
                    pFC = pInFeatureClass.Search(Nothing, False)
                    '']] get the next feature from the cursor
                    pFe = pFC.NextFeature

                    While Not pFe Is Nothing

                        ']] make sure the process can be canceled
                        If iD Mod kPC = 0 Then
                            ' A cancel leaves the loop with the header and the records written so
                            ' far still in the file. The function then returns -1.
                            If Not pTrkC.Continue Then
                                bC = False
                                Exit While
                            End If
                            pStepPr.Message = iD & ResourceLoader.GetString(64918) & c & ResourceLoader.GetString(64927)
                            pStepPr.Position = iD
                        End If

                        ' This branch reads each shape as a polygon.
                        pPygn = CType(pFe.Shape, IPolygon)
                        If pPygn.IsEmpty Then

                            ' GeC and pColl keep their values across iterations. Clearing them
                            ' here stops an empty shape from rewriting the previous feature's
                            ' parts.
                            pColl = Nothing
                            GeC = Nothing

                        Else

                            If Not tSpRef Is Nothing Then
                                pPygn.Project(tSpRef)
                            End If

                            pPc = CType(pPygn, ESRI.ArcGIS.Geometry.IPolycurve2)
                            ' DensifyByAngle, with a practically unbounded length and a one-degree
                            ' angle, turns curved segments into straight pieces. The optional
                            ' Densify then splits segments longer than dDensify. For example,
                            ' dDensify = 10 turns a 35-unit segment into pieces of at most 10.
                            pPc.DensifyByAngle(1000000000.0, Math.PI / 180)
                            If dDensify > 0# Then pPc.Densify(dDensify, p_zero) ']] trial

                            ' The implicit cast views the curve as a collection of its parts, and
                            ' each part is read as a point collection below.
                            GeC = pPc

                        End If

                        If Not bZZ Then
                            ' The attribute height is read once per feature and shared by all its
                            ' vertices. Nothing and DBNull become zero, and other values are
                            ' converted to Single. A value that cannot convert raises an exception
                            ' and the run ends with -99.
                            If pFe.Value(i) Is Nothing Then
                                elF = p_zero
                            Else
                                If IsDBNull(pFe.Value(i)) Then
                                    elF = p_zero
                                Else
                                    elF = pFe.Value(i)
                                End If
                            End If
                        End If

                        ']] count points for BBI-estimate
                        If Not GeC Is Nothing Then
                            ' All parts are counted before any is written, so a feature that
                            ' crosses the limit is skipped whole. Example: with aP = 1000 and 990
                            ' vertices already counted, a feature with parts of 12 and 8 points
                            ' gives 1010 > 1000. The loop then stops, leaving 990 records in the
                            ' file, and the function returns -99.
                            geoCnt = GeC.GeometryCount
                            For i2 = 0 To geoCnt - 1
                                pColl = GeC.Geometry(i2)
                                pPtC = pColl.PointCount
                                iCD = iCD + pPtC
                            Next
                            If Not cCnt Then
                                If iCD > aP Then

                                    sMessage = ResourceLoader.GetString(131142)
                                    iCD = -99
                                    Exit While
                                End If
                            End If

                            ' This second pass writes each part through ETM_WritePointColl and
                            ' passes the feature's attribute height elF.
                            For i2 = 0 To geoCnt - 1
                                pColl = GeC.Geometry(i2)
                                '']] write the pointColl
                                ETM_WritePointColl(pColl, bZZ, bZzero, elF, binWriter)

                            Next
                        End If

                        ']] get the next feature from the cursor
                        pFe = pFC.NextFeature
                        ']] counter
                        iD = iD + 1
                    End While

                Case ResourceLoader.GetString(9338)

                    pFC = pInFeatureClass.Search(Nothing, False)
                    '']] get the next feature from the cursor
                    pFe = pFC.NextFeature


                    While Not pFe Is Nothing

                        ']] make sure the process can be canceled
                        If iD Mod kPC = 0 Then
                            If Not pTrkC.Continue Then
                                bC = False
                                Exit While
                            End If
                            pStepPr.Message = iD & ResourceLoader.GetString(64918) & c & ResourceLoader.GetString(64927)
                            pStepPr.Position = iD
                        End If

                        ' This branch follows the polygon flow, but the shape is cast straight to
                        ' IPolycurve2 without going through IPolygon.
                        pPc = CType(pFe.Shape, ESRI.ArcGIS.Geometry.IPolycurve2)
                        If pPc.IsEmpty Then

                            pColl = Nothing
                            ' The reset is needed for the same reason as in the polygon branch:
                            ' GeC would otherwise still hold the previous feature's parts.
                            GeC = Nothing

                        Else

                            If Not tSpRef Is Nothing Then
                                pPc.Project(tSpRef)
                            End If

                            pPc.DensifyByAngle(1000000000.0, Math.PI / 180)
                            If dDensify > 0# Then pPc.Densify(dDensify, p_zero) ']] trial

                            GeC = pPc

                        End If

                        If Not bZZ Then
                            If pFe.Value(i) Is Nothing Then
                                elF = p_zero
                            Else
                                If IsDBNull(pFe.Value(i)) Then
                                    elF = p_zero
                                Else
                                    elF = pFe.Value(i)
                                End If
                            End If
                        End If

                        ']] count points for BBI-estimate
                        If Not GeC Is Nothing Then
                            geoCnt = GeC.GeometryCount
                            For i2 = 0 To geoCnt - 1
                                pColl = GeC.Geometry(i2)
                                pPtC = pColl.PointCount
                                iCD = iCD + pPtC
                            Next
                            If Not cCnt Then
                                If iCD > aP Then

                                    sMessage = ResourceLoader.GetString(131142)
                                    iCD = -99
                                    Exit While
                                End If
                            End If

                            For i2 = 0 To geoCnt - 1
                                pColl = GeC.Geometry(i2)
                                '']] write the pointColl
                                ETM_WritePointColl(pColl, bZZ, bZzero, elF, binWriter)

                            Next
                        End If

                        ']] get the next feature from the cursor
                        pFe = pFC.NextFeature
                        ']] counter
                        iD = iD + 1
                    End While

                Case ResourceLoader.GetString(54208)

                    pFC = pInFeatureClass.Search(Nothing, False)

                    '']] get the next feature from the cursor
                    pFe = pFC.NextFeature

                    While Not pFe Is Nothing

                        ']] make sure the process can be canceled
                        If iD Mod kPC = 0 Then
                            If Not pTrkC.Continue Then
                                bC = False
                                Exit While
                            End If
                            pStepPr.Message = iD & ResourceLoader.GetString(64918) & c & ResourceLoader.GetString(64927)
                            pStepPr.Position = iD
                        End If

                        ' Here the shape itself serves as a single point collection. There is no
                        ' densifying, and Z is chosen per point in the loop below.
                        pF = pFe.Shape
                        If pF.IsEmpty Then

                            ' Without this reset, an empty shape would rewrite the previous
                            ' feature's points.
                            pColl = Nothing

                        Else

                            If Not tSpRef Is Nothing Then
                                pF.Project(tSpRef)
                            End If

                            pColl = pF

                        End If

                        If Not bZZ Then
                            If pFe.Value(i) Is Nothing Then
                                elF = p_zero
                            Else
                                If IsDBNull(pFe.Value(i)) Then
                                    elF = p_zero
                                Else
                                    elF = pFe.Value(i)
                                End If
                            End If
                        End If

                        ']] count points for BBI-estimate
                        If Not pColl Is Nothing Then
                            ' The limit check runs before the loop, so a shape that crosses the
                            ' limit writes none of its points.
                            pPtC = pColl.PointCount
                            iCD = iCD + pPtC

                            If Not cCnt Then
                                If iCD > aP Then

                                    sMessage = ResourceLoader.GetString(131142)
                                    iCD = -99
                                    Exit While
                                End If
                            End If

                            For i2 = 0 To pPtC - 1
                                pPt = pColl.Point(i2)
                                ' Z precedence for each point: forced zero first, then the point's
                                ' own Z when HasZ accepts it, then the attribute, which is read
                                ' again for each point.
                                If bZzero Then
                                    elF = p_zero
                                ElseIf bZZ Then
                                    If GeometryHelper.HasZ(pPt, True) Then
                                        elF = pPt.Z
                                    Else
                                        elF = p_zero
                                    End If
                                Else
                                    If pFe.Value(i) Is Nothing Then
                                        elF = p_zero
                                    Else
                                        If IsDBNull(pFe.Value(i)) Then
                                            elF = p_zero
                                        Else
                                            elF = pFe.Value(i)
                                        End If
                                    End If
                                End If

                                ']] write the pointColl
                                binWriter.Write(pPt.x) ']] X
                                binWriter.Write(pPt.y) ']] Y
                                binWriter.Write(elF) ']] Z

                            Next i2

                        End If

                        ']] get the next feature from the cursor
                        pFe = pFC.NextFeature
                        ']] counter
                        iD = iD + 1

                    End While

                Case ResourceLoader.GetString(16459)

                    pFC = pInFeatureClass.Search(Nothing, False)
                    '']] get the next feature from the cursor
                    pFe = pFC.NextFeature
                    While Not pFe Is Nothing

                        ']] make sure the process can be canceled
                        If iD Mod kPC = 0 Then
                            If Not pTrkC.Continue Then
                                bC = False
                                Exit While
                            End If
                            pStepPr.Message = iD & ResourceLoader.GetString(64918) & c & ResourceLoader.GetString(64927)
                            pStepPr.Position = iD
                        End If

                        ' ShapeCopy returns a separate point, so projecting it below leaves the
                        ' feature's stored shape alone.
                        pPt = CType(pFe.ShapeCopy, IPoint)
                        ' Empty points write nothing and are not counted, but they still advance
                        ' iD for progress.
                        If pPt.IsEmpty = False Then

                            ' Each non-empty point adds one to the count before the limit check. A
                            ' point that crosses the limit is therefore neither projected nor
                            ' written.
                            iCD = iCD + 1

                            If Not cCnt Then
                                If iCD > aP Then

                                    sMessage = ResourceLoader.GetString(131142)
                                    iCD = -99
                                    Exit While

                                End If
                            End If

                            ']] transform the coordinates
                            If Not tSpRef Is Nothing Then
                                pPt.Project(tSpRef)

                            End If

                            ']] write the pointData
                            If bZzero Then

                                ' With a forced zero height, the attribute and the geometry Z are
                                ' never read.
                                elF = 0

                            ElseIf bZZ Then

                                If GeometryHelper.HasZ(pPt, True) Then
                                    elF = pPt.Z
                                Else
                                    elF = p_zero
                                End If

                            ElseIf pFe.Value(i) Is Nothing Then

                                elF = p_zero

                            ElseIf IsDBNull(pFe.Value(i)) Then

                                elF = p_zero

                            Else

                                elF = pFe.Value(i)

                            End If


                            ']] write the pointData
                            binWriter.Write(pPt.x) ']] X
                            binWriter.Write(pPt.y) ']] Y
                            binWriter.Write(elF) ']] Z

                        End If
                        ']] get the next feature from the cursor
                        pFe = pFC.NextFeature
                        ']] counter
                        iD = iD + 1
                    End While

            End Select

            ']] close the output file
            binWriter.Close()

            ']] output a cancel event
            If Not bC Then

                ' A cancel, or a False start from ShowProgressDialog, shows a message and returns
                ' -1, even though the file already holds the header and any records written.
                DialogHelper.ShowError(ResourceLoader.GetString(65830), ResourceLoader.GetString(131064), False)
                ETM_WritePointCoords = -1

            Else
                ' iCD is either the vertex count or -99 when the limit stopped a loop. Of the two
                ' ways to get -99, only the limit case sets sMessage.
                ETM_WritePointCoords = iCD

            End If

        Catch ex As Exception

            ' The output file may stay partly written here. Closing flushes it, which can fail again
            ' after a failed write; the run still ends with -99.
            If Not binWriter Is Nothing Then
                Try
                    ' A second failure while closing is ignored, so the error dialog below still
                    ' appears and the run still ends with -99.
                    binWriter.Close()
                Catch
                End Try
            End If
            DialogHelper.ShowError(Err.Description & NativeMethods.GetNewLine(), ResourceLoader.GetString(131064), False)
            ' This is the same value the limit uses. Here sMessage is left unchanged.
            ETM_WritePointCoords = -99

        Finally

            ']] release Object-Ressources
            NativeMethods.ReleaseObject(pFC)

            ']] get rid of the ProgressDialog when you are done.
            bC = AppPaths.CloseProgressDialog(pProgD, pStepPr, pTrkC)

        End Try

    End Function

End Module
End Namespace
