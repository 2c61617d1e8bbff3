' Runs a set of polygon operations: cleaning, centerlines, dissolve, elimination, hole filling,
' generalization, partitioning and adjacency. Each public ETGWCore function returns a new feature
' class, or Nothing on failure. Every function follows one path: initialize through NativeMethods,
' validate the inputs and return Nothing at the first bad one, run the two gates under 'check
' licenses', refuse an output name that already exists, then hand the work to PolygonGeneralizer,
' AppPaths or FeatureClassBuilder. A gate or delegate failure reaches the FunctionEnd label with a
' reason in sMSgPrefix, so one block reports both skipped and failed runs. Message texts and many
' fixed arguments come from ResourceLoader by number, and no state is kept between calls.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Location
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Math
Imports System.Management
Imports System.Security.Principal
Imports App
Namespace JalneVik
Partial Public Class ETGWCore

#Region "Data Management"
    ''Polygon functions
    Public Function CleanPolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal dFuzzy As Double, Optional ByVal sOverlapsFName As String = "") As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        ' bOverlaps and pOverlapsFC are set only once every check has passed, just before
        ' PolygonGeneralizer.CleanPolygons receives them.
        Dim bOverlaps As Boolean
        Dim pOverlapsFC As IFeatureClass
        ' An exception raised anywhere inside this block is not rethrown: the Catch shows the
        ' failure text with ex.Message and returns Nothing.
        Try
            ' Runs before any validation, so even a call with a Nothing input still initializes
            ' through NativeMethods first.
            Call NativeMethods.InitializeApplication()
            ' Used as the caption of every message this call shows, except the closing 54036
            ' message, which has an empty caption.
            Dim sFunctionName As String = ResourceLoader.GetString(9186)
            Dim sMSgPrefix As String = String.Empty
            ' Stays Nothing on every GoTo path, and that is what makes the FunctionEnd block
            ' report failure.
            Dim pOutFC As IFeatureClass = Nothing

            'check parameter values
            If pInFC Is Nothing Then
                ' Parameter errors return directly without passing FunctionEnd, so only this one
                ' message is shown and the closing 54036 message is skipped.
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            ' The name returned by GetShapeType must equal resource string 9171; any other type
            ' stops here, before the gates run.
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54315), sFunctionName, True)
                Return Nothing
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            ' Second gate: the key from KeyTable.ReadKey must pass ValidateKey, or reason 53962 is
            ' recorded. Both gates call CheckRelease with resource 148 before jumping.
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            ' An existing output is never overwritten: the run is skipped with reason 53983, and
            ' pOutFC stays Nothing.
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)
            pOverlapsFC = Nothing
            ' Trim makes a whitespace-only name count as empty, so "   " turns the overlaps output
            ' off just like the default "".
            If Len(Trim(sOverlapsFName)) = 0 Then
                bOverlaps = False
            ElseIf FieldHelper.FileExists(sOverlapsFName) Then
                sMSgPrefix = ResourceLoader.GetString(58016)
                bOverlaps = False
                sOverlapsFName = ""
            Else
                bOverlaps = True
            End If
            ' pOverlapsFC is passed still Nothing. The 58129 and 54199 strings and True are fixed,
            ' so callers control only the input, the output name, dFuzzy and the overlaps name.
            pOutFC = PolygonGeneralizer.CleanPolygons(pInFC, sOutFName, ResourceLoader.GetString(58129), dFuzzy, ResourceLoader.GetString(54199), True, bOverlaps, sOverlapsFName, pOverlapsFC)
' Every GoTo lands here with pOutFC still Nothing, so the reason in sMSgPrefix is appended to the
' 54021 failure text. If the delegate itself returned Nothing, the prefix is empty unless the
' overlaps branch set it.
FunctionEnd:
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                ' The closing message uses an empty caption and False, and it follows both the
                ' failure and the success message.
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            ' The resource number is looked up again because sFunctionName is declared inside Try
            ' and is out of scope in Catch. ex.Message takes the place of sMSgPrefix.
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(9186), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function

#Region "Generalization"
    ''Polygon functions
    Public Function CreateCenterlines(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal dMaxWidth As Double, ByVal dMinWidth As Double, ByVal sCenterlinesType As String, Optional ByVal bSmooth As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        Try
            Call NativeMethods.InitializeApplication()
            Dim sFunctionName As String = ResourceLoader.GetString(30011)
            Dim sMSgPrefix As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing
            'check parameter values
            If pInFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            ' Same shape-type test as the other wrappers, but a mismatch reports message 56695
            ' rather than 54315.
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(56695), sFunctionName, True)
                Return Nothing
            End If
            ' sCenterlinesType must equal one of two resource strings, or the call returns before
            ' the gates. dMaxWidth and dMinWidth get no range check here.
            If Not (sCenterlinesType = ResourceLoader.GetString(58136) Or sCenterlinesType = ResourceLoader.GetString(58149)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(58164), sFunctionName, True)
                Return Nothing
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)
            ' The widths go in min first and max second, the reverse of this method's parameter
            ' order. sMSgPrefix, still empty at this point, is passed along as well.
            pOutFC = AppPaths.CreateCenterlines(pInFC, sOutFName, dMinWidth, dMaxWidth, sCenterlinesType, bSmooth, sMSgPrefix)
FunctionEnd:
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(30011), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Manipulation"
    ''Polygon functions
    Public Function DissolvePolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal dissolveFields As System.Collections.Generic.List(Of String), Optional ByVal updateRules As System.Collections.Generic.Dictionary(Of String, String) = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        Try
            Call NativeMethods.InitializeApplication()
            Dim sFunctionName As String = ResourceLoader.GetString(51181)
            Dim sMSgPrefix As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing

            'check parameter values
            If pInFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54315), sFunctionName, True)
                Return Nothing
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)
            ' With no caller rules, one rule is built for each editable field that is not a
            ' dissolve field, each mapped to resource string 58231. For example, editable fields
            ' NAME, CODE and AREA with dissolveFields {CODE} give rules for NAME and AREA only.
            If updateRules Is Nothing Then
                ' The new dictionary replaces the ByVal parameter locally; the caller's Nothing is
                ' not changed.
                updateRules = New Dictionary(Of String, String)
                With pInFC.Fields
                    For i As Integer = 0 To .FieldCount - 1
                        If .Field(i).Editable Then
                            ' If dissolveFields is Nothing, this line throws and the call ends in
                            ' the Catch, which shows the failure message. If the caller supplies updateRules, this
                            ' loop is skipped and dissolveFields goes on unchecked.
                            If dissolveFields.Contains(.Field(i).Name) = False Then
                                ' List.Contains compares with the default string comparer, so a
                                ' dissolve entry "code" does not exclude a field named "CODE", and
                                ' that field gets a rule too.
                                updateRules.Add(.Field(i).Name, ResourceLoader.GetString(58231))
                            End If
                        End If
                    Next
                End With
            End If
            ' Caller-supplied updateRules arrive here unchanged, never compared with the fields of
            ' pInFC.
            pOutFC = PolygonGeneralizer.DissolvePolygons(pInFC, sOutFName, dissolveFields, updateRules)
FunctionEnd:
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(51181), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function

#Region "Elimination"
    Public Function Eliminate(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal sSelectionMethod As String, ByVal sEliminationMethod As String, Optional ByVal sExpression As String = "", Optional ByVal dRatio As Double = 0, Optional ByVal sJoinField As String = "") As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        Try
            Call NativeMethods.InitializeApplication()
            Dim sFunctionName As String = ResourceLoader.GetString(20196)
            Dim sMSgPrefix As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing

            'check parameter values
            If pInFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(56695), sFunctionName, True)
                Return Nothing
            End If
            ' Three selection methods are accepted. Which one is chosen decides below whether
            ' sExpression or dRatio must be set.
            If Not (sSelectionMethod = ResourceLoader.GetString(58242) Or sSelectionMethod = ResourceLoader.GetString(58255) Or sSelectionMethod = ResourceLoader.GetString(58274)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(58297), sFunctionName, True)
                Return Nothing
            End If
            ' Five elimination methods are accepted, and only 58424 needs a join field.
            If Not _
                (sEliminationMethod = ResourceLoader.GetString(58364) Or sEliminationMethod = ResourceLoader.GetString(58381) Or _
                sEliminationMethod = ResourceLoader.GetString(58394) Or sEliminationMethod = ResourceLoader.GetString(58409) Or _
                sEliminationMethod = ResourceLoader.GetString(58424)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(58445), sFunctionName, True)
                Return Nothing
            End If
            ' Expression selection (58242) needs a non-empty sExpression. A string of spaces
            ' passes, because this test has no Trim, unlike the overlaps check in CleanPolygons.
            If sSelectionMethod = ResourceLoader.GetString(58242) Then
                If sExpression = "" Then
                    Call DialogHelper.DisplayMsg(ResourceLoader.GetString(58516), sFunctionName, True)
                    Return Nothing
                End If
            ElseIf sSelectionMethod = ResourceLoader.GetString(58255) Or sSelectionMethod = ResourceLoader.GetString(58274) Then
                ' Both ratio-based methods need 0 < dRatio <= 1. For example, 0.25 and 1 pass,
                ' while 0 (the default), -0.5 and 1.5 are rejected.
                If dRatio <= 0 Or dRatio > 1 Then
                    Call DialogHelper.DisplayMsg(ResourceLoader.GetString(58611), sFunctionName, True)
                    Return Nothing
                End If
            End If
            If sEliminationMethod = ResourceLoader.GetString(58424) Then
                If sJoinField = "" Then
                    Call DialogHelper.DisplayMsg(ResourceLoader.GetString(58779), sFunctionName, True)
                    Return Nothing
                End If
                ' FindField returns -1 for a name it does not find, so a join field missing from
                ' pInFC is rejected, with its name placed before message 58872.
                If Not pInFC.FindField(sJoinField) <> -1 Then
                    Call DialogHelper.DisplayMsg(sJoinField & ResourceLoader.GetString(58872), sFunctionName, True)
                    Return Nothing
                End If
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            ' The call below passes both dRatio and sExpression whatever the selection method, so
            ' the unused one arrives with its default or the caller's value. dRatio sits before
            ' sEliminationMethod in that argument list.
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)
            'select method
            pOutFC = PolygonGeneralizer.Eliminate(pInFC, sOutFName, sSelectionMethod, dRatio, sEliminationMethod, _
            sExpression, sJoinField)
FunctionEnd:
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(20196), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' dAreaTol defaults to 0 and is not validated here; it goes unchanged to
    ''' PolygonGeneralizer.FillPolygonHoles.
    ''' </summary>
    Public Function FillPolygonHoles(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, Optional ByVal dAreaTol As Double = 0) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        Try
            Call NativeMethods.InitializeApplication()
            Dim sFunctionName As String = ResourceLoader.GetString(40029)
            Dim sMSgPrefix As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing

            'check parameter values
            If pInFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54315), sFunctionName, True)
                Return Nothing
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)
            ' Besides the caller's tolerance, three fixed resource strings are passed. 54199 is
            ' the same string given to CleanPolygons and to the stand-alone generalizer.
            pOutFC = PolygonGeneralizer.FillPolygonHoles(pInFC, sOutFName, ResourceLoader.GetString(54199), dAreaTol, ResourceLoader.GetString(58913), ResourceLoader.GetString(58974))
FunctionEnd:
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(40029), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function

#Region "Generalization"
    ''Polygon functions
    Public Function GeneralizePolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal dGenTol As Double, Optional ByVal bStandAlone As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        Try
            ' Like every wrapper, this one re-initializes on each call, so nothing from an earlier
            ' call is relied on.
            Call NativeMethods.InitializeApplication()
            Dim sFunctionName As String = ResourceLoader.GetString(28979)
            Dim sMSgPrefix As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing

            'check parameter values
            If pInFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54315), sFunctionName, True)
                Return Nothing
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)
            ' bStandAlone, False by default, picks the implementation. Only FeatureClassBuilder
            ' receives the extra 54199 argument, and both receive dGenTol without any range check.
            If bStandAlone Then
                pOutFC = FeatureClassBuilder.GeneralizePolygons(pInFC, sOutFName, dGenTol, ResourceLoader.GetString(54199))  'In Stand Alone mode
            Else
                pOutFC = PolygonGeneralizer.GeneralizePolygons(pInFC, sOutFName, dGenTol) 'In ArcInfo mode
            End If
FunctionEnd:
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(28979), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region
#End Region

#Region "Partition"
    ''' <summary>
    ''' A second feature class supplies the split features, and both inputs are checked before the
    ''' gates run.
    ''' </summary>
    Public Function PartitionPolygons(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal pSplitFc As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        Try
            Call NativeMethods.InitializeApplication()
            Dim sFunctionName As String = ResourceLoader.GetString(29786)
            Dim sMSgPrefix As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing


            'check parameter values
            If pInFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(56695), sFunctionName, True)
                Return Nothing
            End If

            ' A missing split layer shows the same 53821 message as a missing input, so the text
            ' alone does not say which one was Nothing.
            If pSplitFc Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            ' The split layer must match shape-type resource 9338, a different name from the 9171
            ' required of pInFC; a mismatch shows 59011.
            If Not (NativeMethods.GetShapeType(pSplitFc) = ResourceLoader.GetString(9338)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(59011), sFunctionName, True)
                Return Nothing
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)

            ' No resource strings or numeric options are added here; the two layers and the output
            ' name go through as given.
            pOutFC = PolygonGeneralizer.PartitionPolygons(pInFC, pSplitFc, sOutFName)
FunctionEnd:
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(29786), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Proximity"
    ''' <summary>
    ''' sIDField is passed on without a FindField check, unlike the join field in Eliminate.
    ''' </summary>
    Public Function PolygonAdjacency(ByVal pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal sOutFName As String, ByVal sIDField As String, Optional ByVal bTouching As Boolean = False) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bIsTerr As Boolean
        Try
            Call NativeMethods.InitializeApplication()
            Dim sFunctionName As String = ResourceLoader.GetString(40693)
            Dim sMSgPrefix As String = String.Empty
            Dim pOutFC As IFeatureClass = Nothing

            'check parameter values
            If pInFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If
            If Not (NativeMethods.GetShapeType(pInFC) = ResourceLoader.GetString(9171)) Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54315), sFunctionName, True)
                Return Nothing
            End If
            'check licenses
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                bIsTerr = NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53921)
                GoTo FunctionEnd
            End If
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                Call NativeMethods.CheckRelease(ResourceLoader.GetString(148))
                sMSgPrefix = ResourceLoader.GetString(53962)
                GoTo FunctionEnd
            End If
            If FieldHelper.FileExists(sOutFName) Then
                sMSgPrefix = ResourceLoader.GetString(53983)
                GoTo FunctionEnd
            End If

            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54010), sFunctionName, True)
            ' bTouching, False by default, selects PolygonNeighbors. True selects
            ' PolygonAdjacency, and both receive the same three arguments.
            If bTouching Then
                pOutFC = PolygonGeneralizer.PolygonAdjacency(pInFC, sOutFName, sIDField)   'touching
            Else
                pOutFC = PolygonGeneralizer.PolygonNeighbors(pInFC, sOutFName, sIDField)
            End If
FunctionEnd:
            ' Both branches can return Nothing, which lands here with an empty sMSgPrefix, so only
            ' the 54021 text is shown.
            If pOutFC Is Nothing Then
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & sMSgPrefix, sFunctionName, True)
                Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            End If
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54127), sFunctionName, True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return pOutFC
        Catch ex As Exception
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(40693), True)
            Call DialogHelper.DisplayMsg(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region
#End Region

End Class
End Namespace
