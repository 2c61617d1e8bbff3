' These functions run geometry conversions on a feature class: COGO inverse, dropping Z and M
' values, multipoint-to-point and multipoint-to-polyline, grouping points into multipoints,
' polylines or polygons, adding Z and M to points, and polygon-to-points. Every public function
' follows the same sequence: it calls ClearOperationStack, loads its dialog title, rejects null or
' wrong-geometry input, passes a chain of gating checks that ends with an output-name existence
' test, and only then calls a builder in FeatureClassBuilder2 or LineRasterizer. Two locals carry
' the result of that sequence to the final reporting step: pOutFC is Nothing unless the builder
' returned a class, and sLogMsg holds the reason for a skip. Each function has its own copy of
' this logic and shares no state with the others, so a change to the gating chain or the messages
' must be repeated in every function.
Imports System.Management
Imports System.Math
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataManagementTools
Imports App

Namespace JalneVik
'*******************************************************************************
Partial Public Class ETGWCore
#Region "Geometry Toolbar"
    'Geometry Toolbar - Cogo Inverse
    Public Function CogoInverse(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal bCoords As Boolean, ByVal bZattrib As Boolean, ByVal sDirType As String, ByVal sDirUnits As String, ByVal iLinPrec As Integer, ByVal iAngPrec As Integer) As IFeatureClass
        ' pOutFC is assigned only by the builder call, so a Nothing here at the final If means
        ' either a gating branch fired or the builder itself returned Nothing.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            ' This runs first on every call, before the null check, so even the early Returns
            ' below happen after it.
            NativeMethods.ClearOperationStack()
            ' The title is loaded before any check can fail, which keeps it available to every
            ' DialogHelper call, including the ones in the Catch block.
            sFuncDisplayName = ResourceLoader.GetString(14804)
            ' The reason text starts empty; if every gate passes but the builder returns Nothing,
            ' the failure dialog shows only the 54021 prefix with nothing appended.
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                ' A null input returns here, before the gating chain, so no license message and no
                ' closing 54036 message are shown on this path.
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            ' VB's Or does not short-circuit, so ReturnGeometryType runs twice. Input passes when
            ' its type equals either resource 9171 or 9338, which are the same two keys
            ' PointsToPolygons and PointsToPolylines pass as target types to Point2PolygonExec.
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(9171) Or NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(9338)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Function requires a Polygon.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                ' The first two branches show the same message (resource 148). They differ only in
                ' the reason text appended to the failure dialog later, 53921 here and 53962
                ' below, which tells the two cases apart.
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' This dialog appears before the builder runs, so the user sees it even when the
                ' builder later throws into the Catch block.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.CogoInverseExec(pInFC, sOutFName, bCoords, bZattrib, sDirType, sDirUnits, iLinPrec, iAngPrec)
            End If

            ' Only this final step decides between the failure and success dialogs. It looks at
            ' pOutFC alone, not at which branch ran.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                ' The closing dialog uses resource 54036 with an empty title and False as its
                ' third argument, unlike the earlier calls. It is sent on failure, on success and
                ' in Catch, but not on the early input-check Returns.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                ' The builder's feature class is handed back as returned; nothing here checks its
                ' contents.
                Return pOutFC
            End If
        Catch ex As Exception
            ' Any exception from the checks or the builder lands here. It shows the exception text
            ' as a failure message and returns Nothing, so by return value alone a caller cannot
            ' tell it apart from a reported failure.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ' Assigning to the function name and then calling Exit Function has the same effect as
            ' Return Nothing.
            CogoInverse = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Drop Z Information
    Public Function DropZM(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        ' The locals and their roles match those in CogoInverse; pOutFC stays Nothing unless the
        ' builder runs and returns a class.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            ' Resource 38798 is the title for every dialog this function shows, including the
            ' closing and Catch messages that use it.
            sFuncDisplayName = ResourceLoader.GetString(38798)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input fClass has Z or M fields
            If (NativeMethods.CheckForFCZinfo(pInFC) Or NativeMethods.CheckForFCMinfo(pInFC)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class ZM data" & vbNewLine & "Input feature class does not have ZM data.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' The builder below receives only the input, the output name and resource 54199.
                ' The same key is passed to MultipointToPointsExec, MultipointToPolylineExec and
                ' PolyToPointExec.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.DropZMexec(pInFC, sOutFName, ResourceLoader.GetString(54199))
            End If

            ' If the builder returned Nothing after all gates passed, sLogMsg is still empty and
            ' the failure dialog carries only the 54021 prefix.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' As in CogoInverse, an exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ' As in CogoInverse, this pairs a function-name assignment with Exit Function to
            ' return Nothing.
            DropZM = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Multipoints to Points
    Public Function MultipointsToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal bKeepZM As Boolean = False) As IFeatureClass
        ' bKeepZM defaults to False when the caller omits it, and it is forwarded to the builder
        ' without being used anywhere else here.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            ' Resource 41937 supplies the dialog title for this tool.
            sFuncDisplayName = ResourceLoader.GetString(41937)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input is bind to Multipoint FC
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(54208)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Input geometry should be a Multipoint.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' After this dialog the builder gets the input, the output name, resource 54199
                ' and bKeepZM, in that order.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.MultipointToPointsExec(pInFC, sOutFName, ResourceLoader.GetString(54199), bKeepZM)
            End If

            ' This is the same Nothing test as in CogoInverse; the reason text is empty if the
            ' builder alone failed.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' An exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            MultipointsToPoints = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Multipoints to polyline
    Public Function MultipointToPolyline(ByVal pInFC As IFeatureClass, ByVal sOutFName As String) As IFeatureClass
        ' This takes the same inputs as MultipointsToPoints except bKeepZM, so its builder call
        ' has no way to be told whether to keep Z or M values.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            ' Resource 43989 is this tool's title; it is the only per-tool value loaded before the
            ' checks.
            sFuncDisplayName = ResourceLoader.GetString(43989)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input is bind to Multipoint FC
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(54208)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Input geometry should be a Multipoint.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' This is the last dialog before MultipointToPolylineExec runs with the input, the
                ' output name and key 54199.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.MultipointToPolylineExec(pInFC, sOutFName, ResourceLoader.GetString(54199))
            End If

            ' This reports failure or success using the same two-dialog pattern as the other
            ' tools.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' An exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            MultipointToPolyline = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Points to Multipoints
    Public Function PointsToMultipoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As String, _
                                        Optional ByVal sOrderField As String = "", Optional ByVal sZFieldName As String = "", _
                                        Optional ByVal sMFieldName As String = "", Optional ByVal sLinkField As String = "") As IFeatureClass
        ' This function, PointsToPolygons and PointsToPolylines call the same builder,
        ' Point2PolygonExec, with identical argument order. Only the fifth argument, the target
        ' type key, differs: 54208 here, 9171 and 9338 in the others.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            ' Resource 32820 is the title; the optional field names default to empty strings and
            ' are never filled in here.
            sFuncDisplayName = ResourceLoader.GetString(32820)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input is bind to Point FC
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(16459)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Input feature class geometry should be a Point.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' Neither sIdField nor the optional order, Z, M and link fields are checked here.
                ' Empty strings and names missing from pInFC all reach Point2PolygonExec
                ' unchanged.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.Point2PolygonExec(pInFC, sOutFName, sIdField, sOrderField, ResourceLoader.GetString(54208), sZFieldName, sMFieldName, sLinkField)
            End If

            ' A missing or unusable field surfaces only through a Nothing result or an exception
            ' from the builder.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' An exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ' This returns Nothing after the Catch dialogs, as the sibling functions do.
            PointsToMultipoints = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Add Z M Attributes
    Public Function PointToPointZM(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, Optional ByVal sZFieldName As String = "", Optional ByVal sMFieldName As String = "") As IFeatureClass
        ' Z and M field names are optional and default to empty strings, so a caller may omit
        ' both.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            ' Resource 15223 provides this tool's dialog title.
            sFuncDisplayName = ResourceLoader.GetString(15223)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input is bind to Point FC
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(16459)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Input feature class geometry should be a Point.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' The builder gets the Z and M field names exactly as passed. Nothing here
                ' requires either to be non-empty, so a call with both omitted still reaches
                ' Point2PointZMexec.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.Point2PointZMexec(pInFC, sOutFName, sZFieldName, sMFieldName)
            End If

            ' This reports the outcome through the shared two-dialog pattern.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' An exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            PointToPointZM = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Points to polygons
    Public Function PointsToPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As String, _
                                     Optional ByVal sOrderField As String = "", Optional ByVal sZFieldName As String = "", _
                                     Optional ByVal sMFieldName As String = "", Optional ByVal sLinkField As String = "") As IFeatureClass
        ' This is identical to PointsToMultipoints except for the title key and the target type
        ' key handed to Point2PolygonExec.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            ' Resource 13091 is the title for this tool.
            sFuncDisplayName = ResourceLoader.GetString(13091)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input is bind to Point FC
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(16459)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Input feature class geometry should be a Point.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' The target key 9171 passed below is the same key CogoInverse and PolygonToPoints
                ' accept as input geometry, so an output from this tool can feed those tools.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.Point2PolygonExec(pInFC, sOutFName, sIdField, sOrderField, ResourceLoader.GetString(9171), sZFieldName, sMFieldName, sLinkField)
            End If

            ' This is the same Nothing test; an empty reason means the builder itself produced no
            ' class.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' An exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            PointsToPolygons = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Points to polylines
    Public Function PointsToPolylines(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sIdField As String, _
                                      Optional ByVal sOrderField As String = "", Optional ByVal sZFieldName As String = "", _
                                      Optional ByVal sMFieldName As String = "", Optional ByVal sLinkField As String = "") As IFeatureClass
        ' This is identical to PointsToPolygons apart from the title key (9637) and the target key
        ' (9338) passed to the builder.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            sFuncDisplayName = ResourceLoader.GetString(9637)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input is bind to Point FC
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(16459)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Input feature class geometry should be a Point.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' Key 9338 below is also the second type CogoInverse accepts, so an output from
                ' this tool is valid CogoInverse input.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                pOutFC = FeatureClassBuilder2.Point2PolygonExec(pInFC, sOutFName, sIdField, sOrderField, ResourceLoader.GetString(9338), sZFieldName, sMFieldName, sLinkField)
            End If

            ' This reports the outcome as in the other tools.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' An exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            PointsToPolylines = Nothing
            Exit Function
        End Try
    End Function

    'Geometry Toolbar - Polygon to Points
    Public Function PolygonToPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal sOption As String, _
                                    Optional ByVal bDuplicates As Boolean = False, Optional ByVal bPos As Boolean = False, _
                                    Optional ByVal bKeepZM As Boolean = False) As IFeatureClass
        ' The locals are the same as in the other tools; sOption picks both the conversion and the
        ' builder.
        Dim pOutFC As IFeatureClass
        Dim sFuncDisplayName As String
        Dim sLogMsg As String
        Dim bLicMsg As Boolean
        Try
            NativeMethods.ClearOperationStack()
            ' Resource 12824 supplies the dialog title.
            sFuncDisplayName = ResourceLoader.GetString(12824)
            sLogMsg = String.Empty
            pOutFC = Nothing

            'Check Null
            If pInFC Is Nothing Then
                Call DialogHelper.ShowMessage("Input feature class not found or defined", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check Input is bind to PolygonFC
            If (NativeMethods.ReturnGeometryType(pInFC) = ResourceLoader.GetString(9171)) = False Then
                Call DialogHelper.ShowMessage("Invalid input feature class geometry" & vbNewLine & "Input feature class geometry should be a Polygon.", sFuncDisplayName, True)
                Return Nothing
            End If

            'Check option
            If (sOption = ResourceLoader.GetString(54356) Or sOption = ResourceLoader.GetString(9158) Or _
                sOption = ResourceLoader.GetString(9147) Or sOption = ResourceLoader.GetString(54369) Or _
                sOption = ResourceLoader.GetString(54386)) = False Then
                ' sOption must equal one of five resource strings, compared with VB's string
                ' equality. This check runs before the gating chain, so a bad option returns with
                ' its own message and no license dialog or closing 54036 message.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54411), sFuncDisplayName, True)
                Return Nothing
            End If

            'Checks Output Featureclass name and proceeds if output Featureclass does not exist
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bLicMsg = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                sLogMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.OutputExists(sOutFName) Then
                sLogMsg = ResourceLoader.GetString(53983)
            Else
                ' After this dialog the builder is chosen by sOption: one key routes to
                ' LineRasterizer and the other four route to FeatureClassBuilder2.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFuncDisplayName, True)
                'Runs Custom Geoprocesses
                If sOption = ResourceLoader.GetString(54386) Then
                    ' When sOption equals 54386, this builder gets resource keys 54444 and 54481
                    ' and the fixed number 20000. bDuplicates, bPos and bKeepZM are not passed, so
                    ' they have no effect for this option.
                    pOutFC = LineRasterizer.FeatureToPointExec(pInFC, sOutFName, ResourceLoader.GetString(54444), ResourceLoader.GetString(54481), 20000)
                Else
                    ' For the other four options, sOption itself is forwarded along with
                    ' bDuplicates, 54199, 54444, 54481, bPos and bKeepZM. Keys 54444 and 54481
                    ' reach both builders.
                    pOutFC = FeatureClassBuilder2.PolyToPointExec(pInFC, sOutFName, sOption, bDuplicates, ResourceLoader.GetString(54199), ResourceLoader.GetString(54444), ResourceLoader.GetString(54481), bPos, bKeepZM)
                End If
            End If

            ' Either builder's Nothing result leads to the failure dialog here; because the gates
            ' passed, the reason text is empty.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sLogMsg, sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFuncDisplayName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' An exception shows a failure message and returns Nothing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, sFuncDisplayName, True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            ' As in every function in this file, an exception ends with Nothing returned after the
            ' two Catch dialogs.
            PolygonToPoints = Nothing
            Exit Function
        End Try
    End Function
#End Region
End Class
'*******************************************************************************
End Namespace
