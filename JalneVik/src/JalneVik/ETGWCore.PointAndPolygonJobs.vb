' Wraps eight feature-class operations in one shared call pattern: regular polygons from points,
' point snapping, station points, grid thinning, advanced merge, aggregation, polygon building and
' gap cleaning. Every public function first initialises the native environment and then checks its
' inputs for Nothing and for a geometry type string from NativeMethods.GetFCType. It then passes a
' three-step gate: an arithmetic check over LookupTables.Offsets, the key from KeyTable, and
' whether the output path already exists. Only when all three pass does it call a worker in
' OutputBuilder, PolygonSnapper, FeatureMerger or AppPaths. A Nothing result or any exception is
' reported through DialogHelper and becomes a Nothing return, so callers see failure only as
' Nothing. The functions keep no state of their own between calls.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports App

Namespace JalneVik
Partial Public Class ETGWCore


#Region "Featurebased Tools"

#Region "Points"
    ''' <summary>
    ''' Creates Regular Polygons from points.
    ''' </summary>
    ''' <param name="pInFC">Input Points Featureclass</param>
    ''' <param name="sOutFName">Output Polygon Featureclass</param>
    ''' <param name="iNumberSides">Number of sides for the Regular Polygons</param>
    ''' <param name="sSizeRepresents">Size represents edgelength, diameter or area</param>
    ''' <param name="dSize">Size value to apply or 0 to use SizeField: Fieldname</param>
    ''' <param name="sSizeField">Size field name to apply or empty string to use Size: Double</param>
    ''' <param name="dRotationAngle">Rotation Angle. It is the angle that the Regular Polygon is rotated from north.</param>
    ''' <returns>the Regular Polygon Featureclass</returns>
    Public Function PointsToRegularPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal iNumberSides As Integer, _
    ByVal sSizeRepresents As String, Optional ByVal dSize As Double = 0, Optional ByVal sSizeField As String = "", _
    Optional ByVal dRotationAngle As Double = 0) As IFeatureClass
        ' Declared outside the Try. A Boolean starts False and the only assignment below also sets
        ' False, so CreateRegularPolygonsFC receives False on every path that reaches it.
        Dim bGeometric As Boolean
        Try
            ' The environment is initialised before any resource lookup or validation, and every
            ' tool in this class starts the same way.
            Call NativeMethods.InitExtensionEnvironment()

            ' Used as the dialog title for every message inside the Try. Because it is declared
            ' inside the Try block, the Catch cannot see it and fetches the same resource id
            ' again.
            Dim sFunctionName As String = ResourceLoader.GetString(44034)
            ' Holds the reason appended to the failure message. It is set only on the gate's
            ' failure branches, so when the builder runs and returns Nothing, the user sees just
            ' the prefix.
            Dim sMsg As String = System.String.Empty

            ' Stays Nothing unless the worker runs and returns a feature class; the final If uses
            ' it as the only success test.
            Dim pOutFC As IFeatureClass = Nothing

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                ' Each validation failure shows its own message and returns at once, skipping the
                ' closing message pair at the end.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(16459)) Then
                ' The type string must equal resource 16459 exactly. ThinPoints and SnapPoints use
                ' the same comparison and error text for their input, and BuildPolygons uses it
                ' for its label class.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sFunctionName, True)
                Return Nothing
            ElseIf sSizeRepresents = ResourceLoader.GetString(57645) Or _
                   sSizeRepresents = ResourceLoader.GetString(57664) Or _
                   sSizeRepresents = ResourceLoader.GetString(57685) Then
            Else
                ' Reached only when sSizeRepresents matches none of the three resource strings;
                ' the matching branch above is intentionally empty. Because the tests use Or
                ' rather than OrElse, all three strings are fetched even when the first one
                ' matches.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(57694), sFunctionName, True)
                Return Nothing
            End If
            ' Only the exact pair of empty field and zero size is rejected. Any nonzero dSize,
            ' including a negative one, passes, and so does a field name with dSize 0.
            If sSizeField = "" And dSize = 0 Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(57759), sFunctionName, True)
                Return Nothing
            End If

            ' Runs after validation but before the gate, so it has no effect on which gate branch
            ' is taken.
            If dSize > 0 Then
                bGeometric = False
            End If

            ' Gate shared by all eight tools: a fixed arithmetic check over three entries of
            ' LookupTables.Offsets, then the KeyTable key, then the output path. The ElseIf chain
            ' means only the first failing check sets sMsg, and the worker is called only when all
            ' three pass.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                ' CheckExtension with resource 148 runs on both of the first two failure branches
                ' before sMsg is set. Execution then falls through to the failure report because
                ' pOutFC is still Nothing.
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                ' If a file or folder already exists at sOutFName, the tool stops here, so
                ' existing output is never overwritten.
                sMsg = ResourceLoader.GetString(53983)
            Else
                ' The start message is shown before the worker call, so it appears even if the
                ' worker throws into the Catch.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)
                ' Every argument is passed through unchanged. How size, size field and rotation
                ' combine is decided inside CreateRegularPolygonsFC.
                pOutFC = OutputBuilder.CreateRegularPolygonsFC(pInFC, sOutFName, iNumberSides, sSizeRepresents, dSize, bGeometric, sSizeField, dRotationAngle)
            End If


            ' Both outcomes end with the same closing message (resource 54036, empty title, False
            ' flag) after their own message, so the user always gets a pair.
            If pOutFC Is Nothing Then
                ' The failure text is resource 54021 followed by sMsg. sMsg names the reason after
                ' a gate failure and is empty after a worker failure.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            ' Any exception from validation, the gate or the worker ends here. The title is
            ' fetched by id because sFunctionName is out of scope, and the function returns
            ' Nothing rather than rethrowing.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(44034), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Snaps points to points or point - edges
    ''' </summary>
    ''' <param name="pInFC">Points to be snapped</param>
    ''' <param name="pRefFC">Snapto Layer</param>
    ''' <param name="sOutFName">Output featureclass</param>
    ''' <param name="dSnapTol">Snaptolerance</param>
    ''' <param name="bNearest">Snap To Nearest</param>
    ''' <returns>Featureclass of the snapped points</returns>
    Public Function SnapPoints(ByVal pInFC As IFeatureClass, ByVal pRefFC As IFeatureClass, ByVal sOutFName As String, ByVal dSnapTol As Double, _
Optional ByVal bVertex As Boolean = False, Optional ByVal bNearest As Boolean = False, _
Optional ByVal bSnapToZ As Boolean = False) As IFeatureClass
        ' Follows the same validate, gate, work and report sequence as PointsToRegularPolygons,
        ' with an extra Nothing check on the reference class.
        Try
            Call NativeMethods.InitExtensionEnvironment()

            Dim sFunctionName As String = ResourceLoader.GetString(22833)
            Dim sMsg As String = System.String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(16459)) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sFunctionName, True)
                Return Nothing
            End If

            ' pRefFC is checked only for Nothing, not for geometry type, so a reference class of
            ' any type reaches SnapPoints2Points. Its missing-input message reuses the pInFC text
            ' (53821).
            If (pRefFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)
                ' Z snapping is turned off when the reference class is not Z-aware, whatever the
                ' caller asked for. bSnapToZ is ByVal, so the caller's variable is unchanged, and
                ' the check runs only once the gate has passed.
                If Not NativeMethods.IsZAware(pRefFC) Then
                    bSnapToZ = False
                End If

                ' dSnapTol is not range-checked here, so zero or negative values reach the snapper
                ' as given; bVertex and bNearest pass straight through.
                pOutFC = PolygonSnapper.SnapPoints2Points(pInFC, pRefFC, sOutFName, dSnapTol, bVertex, bNearest, bSnapToZ)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            ' The title is refetched from resource 22833 because sFunctionName, declared inside
            ' the Try, is not visible in the Catch.
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(22833), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Creates Station Points on Line Input Featurelayer
    ''' </summary>
    ''' <param name="pInFC">Input line Featureclass</param>
    ''' <param name="sOutFName">Output Points Featureclass</param>
    ''' <param name="dStationDistance">Distance between two Station Points</param>
    ''' <returns>the Output Points Featureclass</returns>
    Public Function StationPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, ByVal dStationDistance As Double) As IFeatureClass
        Try
            Call NativeMethods.InitExtensionEnvironment()

            Dim sFunctionName As String = ResourceLoader.GetString(22570)
            Dim sMsg As String = System.String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(9338)) Then
                ' The input must match the type string in resource 9338, the same string and error
                ' text (54502) that BuildPolygons requires of its input.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54502), sFunctionName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)
                ' CType throws InvalidCastException if the class does not implement IGeoDataset;
                ' the Catch below reports it. The input's spatial reference is handed to
                ' CreateStationPoints for use with the output points.
                Dim pGeoDS As IGeoDataset = CType(pInFC, IGeoDataset)
                Dim pSpatRef As ISpatialReference = pGeoDS.SpatialReference
                ' dStationDistance is not validated here, so zero or negative spacing is left to
                ' CreateStationPoints.
                pOutFC = OutputBuilder.CreateStationPoints(pInFC, sOutFName, dStationDistance, pSpatRef)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(22570), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reduces Pointdataset by a Grid
    ''' </summary>
    ''' <param name="pInFC">Input Points Featureclass</param>
    ''' <param name="sOutFName">Outputname</param>
    ''' <param name="dTolerance">Tolerance (Gridsize)</param>
    ''' <param name="bBackLink">BackLink to Input or recalculate value (if Value field is selected)</param>
    ''' <param name="sValueField">Value field name</param>
    ''' <returns>Points Featureclass</returns>
    Public Function ThinPoints(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, _
                 ByVal dTolerance As Double, _
                 Optional ByVal bBackLink As Boolean = False, Optional ByVal sValueField As String = "") As IFeatureClass
        Try
            Call NativeMethods.InitExtensionEnvironment()

            Dim sFunctionName As String = ResourceLoader.GetString(26699)
            Dim sMsg As String = System.String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(16459)) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54276), sFunctionName, True)
                Return Nothing
            End If

            ' This is the same gate as the other tools; only the worker call in its final branch
            ' differs.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)
                ' dTolerance, bBackLink and sValueField pass through unchanged. An empty
                ' sValueField is the default and is not checked against the input's fields here.
                pOutFC = OutputBuilder.ThinPoints(pInFC, sOutFName, dTolerance, bBackLink, sValueField)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(26699), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Polygons"

    ''' <summary>
    ''' Checks two inputs against the type string in resource 9171, a merge priority string and a
    ''' fuzzy tolerance. It then maps the priority to a small integer and calls
    ''' FeatureMerger.AdvancedMerge behind the shared gate.
    ''' </summary>
    Public Function AdvancedMerge(ByVal pInFC As IFeatureClass, ByVal pMergeFc As IFeatureClass, ByVal sOutFName As String, _
                                  ByVal sMergePriority As String, ByVal dFuzzy As Double) As IFeatureClass

        ' Declared outside the Try and starts at 0. It keeps 0 unless one of the Select cases
        ' below matches.
        Dim iMergePriority As Int16
        Try
            Call NativeMethods.InitExtensionEnvironment()

            Dim sFunctionName As String = ResourceLoader.GetString(21591)
            Dim sMsg As String = System.String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(9171)) Then
                ' Each input has its own type-error text (56695 for pInFC, 56770 for pMergeFc), so
                ' the user can tell which class was rejected. A Nothing input gives the shared
                ' text 53821 for either one.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(56695), sFunctionName, True)
                Return Nothing
            End If
            If (pMergeFc Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pMergeFc) <> ResourceLoader.GetString(9171)) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(56770), sFunctionName, True)
                Return Nothing
            End If

            ' Validation compares the raw sMergePriority with four resource strings. The Select
            ' below compares UCase(sMergePriority) with four different resource ids, so passing
            ' here does not by itself decide which case matches.
            If sMergePriority = ResourceLoader.GetString(12236) Or _
                sMergePriority = ResourceLoader.GetString(57844) Or _
                sMergePriority = ResourceLoader.GetString(57851) Or _
                sMergePriority = ResourceLoader.GetString(57868) Then
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(57877), sFunctionName, True)
                Return Nothing
            End If

            ' A zero or negative dFuzzy is replaced with the XY tolerance of pInFC; for example,
            ' dFuzzy = 0 becomes the tolerance read from the input class. The merge class's
            ' tolerance is not consulted.
            If dFuzzy <= 0 Then
                dFuzzy = NativeMethods.XYTolerance(pInFC)
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)
            Else

                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)

                ' The cases map in order to -1, 0, 1 and 2. If the uppercased value matches none
                ' of them, iMergePriority stays 0, which gives the same result as the second case.
                Select Case UCase(sMergePriority)
                    Case ResourceLoader.GetString(56406)
                        iMergePriority = -1
                    Case ResourceLoader.GetString(57940)
                        iMergePriority = 0
                    Case ResourceLoader.GetString(57947)
                        iMergePriority = 1
                    Case ResourceLoader.GetString(57964)
                        iMergePriority = 2
                End Select

                ' Receives the possibly defaulted dFuzzy, never a value of zero or below, together
                ' with the mapped priority.
                pOutFC = FeatureMerger.AdvancedMerge(pInFC, pMergeFc, sOutFName, dFuzzy, iMergePriority)

            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If

        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(21591), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Aggregates polygons
    ''' </summary>
    ''' <param name="pInFC">Input Polygon Featureclass</param>
    ''' <param name="sOutFName">Output Polygon Featureclass</param>
    ''' <param name="dAggregateTol">Aggregate Tolerance</param>
    ''' <param name="dAreaTol">Area tolerance</param>
    ''' <returns>Featureclass</returns>
    Public Function AggregatePolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, _
    ByVal dAggregateTol As Double, Optional ByVal dAreaTol As Double = 0) As IFeatureClass
        Try
            Call NativeMethods.InitExtensionEnvironment()

            Dim sFunctionName As String = ResourceLoader.GetString(29495)
            Dim sMsg As String = System.String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(9171)) Then
                ' The input must match the type string in resource 9171. The type-error text 54315
                ' is shared with CleanGaps.
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54315), sFunctionName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)
                ' sMsg is passed to PolyAggregate as its last argument. If PolyAggregate returns
                ' Nothing, whatever sMsg holds afterwards is appended to the failure prefix.
                ' dAreaTol defaults to 0 and is passed unchanged.
                pOutFC = AppPaths.PolyAggregate(pInFC, sOutFName, dAggregateTol, dAreaTol, sMsg)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(29495), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Build Polygons PolyBuild/Createringsfromcontours
    ''' </summary>
    ''' <param name="pInFC">Input Line Featureclass</param>
    ''' <param name="sOutFName">Output Polygon Featureclass</param>
    ''' <param name="bCleanPolylines">Clean Polylines</param>
    ''' <param name="dFuzzy">The fuzzy tolerance used to remove noise in the lines.</param>
    ''' <param name="pLabelFC">Labelpoint Featureclass</param>
    ''' <returns>Built Polygons Output Featureclass</returns>
    Public Function BuildPolygons(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, _
               Optional ByVal bCleanPolylines As Boolean = True, Optional ByVal dFuzzy As Double = 0, Optional ByVal pLabelFC As IFeatureClass = Nothing) As IFeatureClass
        Try
            Call NativeMethods.InitExtensionEnvironment()

            Dim sFunctionName As String = ResourceLoader.GetString(10836)
            Dim sMsg As String = System.String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(9338)) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54502), sFunctionName, True)
                Return Nothing
            ElseIf pLabelFC IsNot Nothing Then
                ' Because of the ElseIf chain, this is reached only after pInFC has passed both
                ' checks. A Nothing pLabelFC is allowed and skips the test; a supplied class must
                ' match the point-type string 16459.
                If NativeMethods.GetFCType(pLabelFC) <> ResourceLoader.GetString(16459) Then
                    Call DialogHelper.ShowMessage(ResourceLoader.GetString(57973), sFunctionName, True)
                    Return Nothing
                End If
            End If

            ' Same defaulting as AdvancedMerge: a zero or negative dFuzzy becomes the XY tolerance
            ' of the input line class.
            If dFuzzy <= 0 Then
                dFuzzy = NativeMethods.XYTolerance(pInFC)
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)
                ' bCleanPolylines defaults to True and pLabelFC may be Nothing. sMsg is handed
                ' over as with PolyAggregate, so text it holds after a failed call is shown to the
                ' user.
                pOutFC = AppPaths.BuildPolygons(pInFC, sOutFName, bCleanPolylines, dFuzzy, pLabelFC, sMsg)
            End If

            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(10836), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Makes Featureclass from the input Polygon Featureclass
    ''' </summary>
    ''' <param name="pInFC">Input Polygon Featureclass</param>
    ''' <param name="sOutFName">Outputname</param>
    ''' <param name="bCleanPolygons">Cleans the polygons instead of removing slivers</param>
    ''' <param name="dFuzzy">Tolerance for cleaning the polygons</param>
    ''' <returns>Featureclass</returns>
    Public Function CleanGaps(ByVal pInFC As IFeatureClass, ByVal sOutFName As String, _
                         Optional ByVal bCleanPolygons As Boolean = False, Optional ByVal dFuzzy As Double = 0) As IFeatureClass
        Try
            Call NativeMethods.InitExtensionEnvironment()

            Dim sFunctionName As String = ResourceLoader.GetString(19991)
            Dim sMsg As String = System.String.Empty

            Dim pOutFC As IFeatureClass = Nothing

            ' The tolerance is defaulted before the input checks, so the Nothing test stops
            ' XYTolerance from being given Nothing. The missing input itself is reported just
            ' below.
            If dFuzzy <= 0 AndAlso pInFC IsNot Nothing Then
                dFuzzy = NativeMethods.XYTolerance(pInFC)
            End If

            ' Check for Input & etc...
            If (pInFC Is Nothing) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(53821), sFunctionName, True)
                Return Nothing
            ElseIf (NativeMethods.GetFCType(pInFC) <> ResourceLoader.GetString(9171)) Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54315), sFunctionName, True)
                Return Nothing
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53921)
            ElseIf Not KeyTable.IsValid(KeyTable.GetKey()) Then
                Call NativeMethods.CheckExtension(ResourceLoader.GetString(148))
                sMsg = ResourceLoader.GetString(53962)
            ElseIf FieldHelper.FileFolderExists(sOutFName) Then
                sMsg = ResourceLoader.GetString(53983)
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54010), sFunctionName, True)
                ' bCleanPolygons chooses between FeatureMerger.CleanPoly and AppPaths.RemSlivers,
                ' and both receive the same dFuzzy. Only RemSlivers is given sMsg, so a CleanPoly
                ' failure shows just the prefix.
                If bCleanPolygons Then
                    pOutFC = FeatureMerger.CleanPoly(pInFC, sOutFName, dFuzzy)
                Else
                    pOutFC = AppPaths.RemSlivers(pInFC, sOutFName, dFuzzy, sMsg)
                End If

            End If

            ' The reporting here is identical to the other tools: an outcome message titled with
            ' sFunctionName, then the shared closing message, then the return.
            If pOutFC Is Nothing Then
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & sMsg, sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return Nothing
            Else
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54127), sFunctionName, True)
                Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                Return pOutFC
            End If
        Catch ex As Exception
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54021) & ex.Message, ResourceLoader.GetString(19991), True)
            Call DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            Return Nothing
        End Try
    End Function
#End Region
#End Region

End Class
End Namespace
