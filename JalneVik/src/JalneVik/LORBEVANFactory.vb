' Makes a set of geoprocessing tools available to ArcGIS through a COM-visible IGPFunctionFactory.
' When the class is registered with COM, it also enrolls itself as a geoprocessing function
' factory. After that, the framework calls the interface members. GetFunctionNames lists the
' advertised tools, GetFunctionName resolves one tool string to a name object, and GetFunction
' builds the tool object itself. The two name members work through integer indices passed to
' GetGPName from App.NameFactory, while GetFunction maps the same strings straight to classes, so
' adding or removing a tool means editing all three tables together. The class has no fields, and
' every member works only from literals and its argument.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App.NameFactory

Namespace JalneVik
''' <summary>
''' ComVisible exposes the class to COM, and the fixed Guid becomes its class id. The CLSID property
''' reads this same Guid back through reflection, so the attribute is the single source of the
''' factory's identity and is what ends up recorded at registration.
''' </summary>
<ComVisible(True), _
Guid("88CFD6D9-325D-4fc9-8FBD-4887B006EB92")> _
Public Class LORBEVANFactory
    Implements IGPFunctionFactory

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration (for example regasm) calls this with the registry key of the class.
    ''' GPFunctionFactories.Register then places the class in the geoprocessing function factory
    ''' component category, which is how ArcGIS discovers factories. Without this call the class
    ''' would be registered as a plain COM object that geoprocessing does not look at.
    ''' </summary>
    <ComRegisterFunction()> _
    Private Shared Sub RegisterFunction(ByVal regKey As String)
        'Required for ArcGIS Geoprocessing registration
        GPFunctionFactories.Register(regKey)
    End Sub

    ''' <summary>
    ''' Counterpart of RegisterFunction, run on COM unregistration. It removes the component
    ''' category entry, so geoprocessing stops enumerating this factory and its tools.
    ''' </summary>
    <ComUnregisterFunction()> _
    Private Shared Sub UnregisterFunction(ByVal regKey As String)
        'Required for ArcGIS Geoprocessing unregistration
        GPFunctionFactories.Unregister(regKey)
    End Sub

#End Region

    ''' <summary>
    ''' Fixed literal reported as the factory alias. It is a separate string from Name below, and
    ''' neither property is derived from the other, so renaming one does not rename the other.
    ''' </summary>
    Private ReadOnly Property Alias_() As String Implements IGPFunctionFactory.Alias
        Get
            Return "NorlaTros119"
        End Get
    End Property
    ''' <summary>
    ''' A new UID is built on every read rather than cached. Its value comes from reflection on the
    ''' runtime type, which for this class is the Guid attribute declared above.
    ''' </summary>
    Private ReadOnly Property CLSID() As UID Implements IGPFunctionFactory.CLSID
        Get
            Dim uidValue As UID = New UIDClass
            ' The "B" format gives the hyphenated lowercase hex digits enclosed in braces, the
            ' registry-style form that UID.Value accepts. For the attribute above the result is
            ' {88cfd6d9-325d-4fc9-8fbd-4887b006eb92}.
            uidValue.Value = Me.GetType.GUID.ToString("B")
            Return uidValue
        End Get
    End Property

    ''' <summary>
    ''' Fixed literal reported as the factory name. It is kept independently of Alias.
    ''' </summary>
    Private ReadOnly Property Name() As String Implements IGPFunctionFactory.Name
        Get
            Return "NorlaTro119"
        End Get
    End Property

    ''' <summary>
    ''' Returns a new tool instance on every call, and nothing is cached. The keys are the tool
    ''' names, not the class names; for example "SplitPolylinesWithFCl" builds
    ''' LORBEVANSplitPolylinesWithFeatureClass. A tool can only be created if its name has a case here.
    ''' </summary>
    Private Function GetFunction(ByVal Name As String) As IGPFunction Implements IGPFunctionFactory.GetFunction
        ' Starting at Nothing means any string without a case below leaves with a null result,
        ' which is how the caller learns there is no tool of that name.
        Dim function_ As IGPFunction = Nothing
        ' Strings are compared under VB's Option Compare rules, and the first matching case wins.
        ' Every key here also has a case in GetFunctionName. A key added only here would build a
        ' tool that no name object points back to.
        Select Case Name
            Case "CleanPolygon" : function_ = New LORBEVANCleanPolygon
            Case "CleanPolyline" : function_ = New LORBEVANCleanPolyline
            Case "Calculate" : function_ = New LORBEVANCalculate
            Case "PointToPolyline" : function_ = New LORBEVANPointToPolyline
            Case "SmoothBezier" : function_ = New LORBEVANSmoothBezier
            Case "SmoothBSpline" : function_ = New LORBEVANSmoothBSpline
            Case "SmoothTSpline" : function_ = New LORBEVANSmoothTSpline
            Case "ExportNodes" : function_ = New LORBEVANExportNodes
            Case "BuildPolygons" : function_ = New LORBEVANBuildPolygons
            Case "CleanDangle" : function_ = New LORBEVANCleanDangle
            Case "CleanPseudo" : function_ = New LORBEVANCleanPseudo
            Case "Generalize" : function_ = New LORBEVANGeneralize
            Case "Densify" : function_ = New LORBEVANDensify
            Case "Erase" : function_ = New LORBEVANErase
            Case "PolygonToPolyline" : function_ = New LORBEVANPolygonToPolyline
            Case "PolylineToPoints" : function_ = New LORBEVANPolylineToPoints
            Case "PolygonToPoints" : function_ = New LORBEVANPolygonToPoints
            Case "PointsToPolygons" : function_ = New LORBEVANPointsToPolygons
            Case "BuildPolygonZTIN" : function_ = New LORBEVANBuildPolygonZTIN
            Case "BuildThiessen" : function_ = New LORBEVANBuildThiessen
            Case "SpatialJoin" : function_ = New LORBEVANSpatialJoin
            Case "SplitByLocation" : function_ = New LORBEVANSplitByLocation
            Case "SplitByAttributes" : function_ = New LORBEVANSplitByAttributes
            Case "CogoInverse" : function_ = New LORBEVANCogoInverse
            Case "PointToPointZM" : function_ = New LORBEVANPointToPointZM
            Case "RenameField" : function_ = New LORBEVANRenameField
            Case "AttributeIndex" : function_ = New LORBEVANAttributeIndex
            Case "SpatialIndex" : function_ = New LORBEVANSpatialIndex
            Case "SelectAndExport" : function_ = New LORBEVANSelectAndExport
            Case "PointAngleAndPosition" : function_ = New LORBEVANPointAngleAndPosition
            Case "CalculateArea" : function_ = New LORBEVANCalculateArea
            Case "CalculateLength" : function_ = New LORBEVANCalculateLength
            Case "Merge" : function_ = New LORBEVANMerge
            Case "TransferAttributes" : function_ = New LORBEVANTransferAttributes
            Case "SpiderDiagram" : function_ = New LORBEVANSpiderDiagram
            Case "PointCoordinates" : function_ = New LORBEVANPointCoordinates
            Case "PolygonCoordinates" : function_ = New LORBEVANPolygonCoordinates
            Case "PolylineCoordinates" : function_ = New LORBEVANPolylineCoordinates
            Case "SplitPolylinesWithFCl" : function_ = New LORBEVANSplitPolylinesWithFeatureClass
            Case "CleanGaps" : function_ = New LORBEVANCleanGaps
            Case "Eliminate" : function_ = New LORBEVANEliminate
            Case "SortShapes" : function_ = New LORBEVANSortShapes
            Case "OrderFields" : function_ = New LORBEVANOrderFields
            Case "BatchErase" : function_ = New LORBEVANBatchErase
            Case "BatchClip" : function_ = New LORBEVANBatchClip
            Case "MergeMulti" : function_ = New LORBEVANMergeMulti
            Case "AdvancedMerge" : function_ = New LORBEVANAdvancedMerge
            Case "PointIntersection" : function_ = New LORBEVANPointIntersection
            Case "Renode" : function_ = New LORBEVANRenode
            Case "StationPoints" : function_ = New LORBEVANStationPoints
            Case "SnapPoints" : function_ = New LORBEVANSnapPoints
            Case "SnapPolylines" : function_ = New LORBEVANSnapPolylines
            Case "BatchDropZM" : function_ = New LORBEVANBatchDropZM
            Case "GetZChars" : function_ = New LORBEVANGetZChars
            Case "PointGridOrigin" : function_ = New LORBEVANPointGridOrigin
            Case "PointGridExtents" : function_ = New LORBEVANPointGridExtents
            Case "VectorGridExtents" : function_ = New LORBEVANVectorGridExtents
            Case "VectorGridOrigin" : function_ = New LORBEVANVectorGridOrigin
            Case "RemoveDuplicates" : function_ = New LORBEVANRemoveDuplicates
            Case "AnalyzeTIN" : function_ = New LORBEVANAnalyzeTIN
            Case "InterpolateContours" : function_ = New LORBEVANInterpolateContours
            Case "ConvexHull" : function_ = New LORBEVANConvexHull
            Case "PolylineToPolygon" : function_ = New LORBEVANPolylineToPolygon
            Case "SymmetricalDifference" : function_ = New LORBEVANSymmetricalDifference
            Case "ThinPoints" : function_ = New LORBEVANThinPoints
            Case "FeaturesToEnvelopes" : function_ = New LORBEVANFeaturesToEnvelopes
            Case "FeaturesToConvexPolygons" : function_ = New LORBEVANFeaturesToConvexPolygons
            Case "FeaturesToCircles" : function_ = New LORBEVANFeaturesToCircles
            Case "FeaturesToRectangles" : function_ = New LORBEVANFeaturesToRectangles
            Case "GeneralizePolygons" : function_ = New LORBEVANGeneralizePolygons
            ' The key and the class suffix differ here: "SmoothPolygonsBSpline" builds
            ' LORBEVANSmoothPolygonsBS. Searching the table by class name will therefore not find
            ' the key a caller has to pass.
            Case "SmoothPolygonsBSpline" : function_ = New LORBEVANSmoothPolygonsBS
            Case "AggregatePolygons" : function_ = New LORBEVANAggregatePolygons
            Case "PartitionPolygons" : function_ = New LORBEVANPartitionPolygons
            Case "CreateCenterlines" : function_ = New LORBEVANCreateCenterlines
            Case "ConnectPoints" : function_ = New LORBEVANConnectPoints
            Case "Ungenerate" : function_ = New LORBEVANUngenerate
            Case "ExportToGoogleEarth" : function_ = New LORBEVANExportToGoogleEarth
            Case "ImportFromGoogle" : function_ = New LORBEVANImportFromGoogle
            Case "ShapeToShapeZ" : function_ = New LORBEVANShapeToShapeZ
            Case "PointToMultipoint" : function_ = New LORBEVANPointToMultipoint
            Case "DispersePoints" : function_ = New LORBEVANDispersePoints
            Case "PolygonCharacteristics" : function_ = New LORBEVANPolygonCharacteristics
            Case "PerpendicularsToPolylines" : function_ = New LORBEVANPerpendicularsToPolylines
            Case "EsriTINToPolygonZ" : function_ = New LORBEVANEsriTINToPolygonZ
            Case "RandomPointsOnPolylines" : function_ = New LORBEVANRandomPointsOnPolylines
            Case "RandomPointsInPolygons" : function_ = New LORBEVANRandomPointsInPolygons
            Case "SplitPolylines" : function_ = New LORBEVANSplitPolylines
            Case "PolygonToPolylineAdvanced" : function_ = New LORBEVANPolygonToPolylineAdvanced
            Case "CleanContourGaps" : function_ = New LORBEVANCleanContourGaps
            Case "StationLines" : function_ = New LORBEVANStationLines
            Case "LinesFromPointDirDist" : function_ = New LORBEVANLinesFromPointDirDist
            Case "PointsAlongPolylines" : function_ = New LORBEVANPointsAlongPolylines
            Case "DropZM" : function_ = New LORBEVANDropZM
            Case "PointsToPieSegments" : function_ = New LORBEVANPointsToPieSegments
            Case "SpiderLink" : function_ = New LORBEVANSpiderLink
            Case "PointsToRectangles" : function_ = New LORBEVANPointsToRectangles
            Case "FillPolygonHoles" : function_ = New LORBEVANFillPolygonHoles
            Case "ExplodeMultiPart" : function_ = New LORBEVANExplodeMultiPart
            Case "PolygonAdjacency" : function_ = New LORBEVANPolygonAdjacency
            Case "ReleaseLicense" : function_ = New LORBEVANReleaseLicense
            Case "CreateConcaveHull" : function_ = New LORBEVANCreateConcaveHull
            Case "CreateClusterPolygons" : function_ = New LORBEVANCreateClusterPolygons
            Case "Allocate" : function_ = New LORBEVANAllocate
            Case "MultipointsToPoints" : function_ = New LORBEVANMultipointsToPoints
            Case "FixGeometry" : function_ = New LORBEVANFixGeometry
            Case "BufferPolylines" : function_ = New LORBEVANBufferPolylines
            Case "NearFeature" : function_ = New LORBEVANNearFeature
            Case "PolylineToMultipoint" : function_ = New LORBEVANPolylineToMultipoint
            Case "MultipointToPolyline" : function_ = New LORBEVANMultipointToPolyline
            Case "PointsToRegularPolygons" : function_ = New LORBEVANPointsToRegularPolygons
            Case "PointGridsInPolygons" : function_ = New LORBEVANPointGridsInPolygons
            Case "UniformPointsInPolygons" : function_ = New LORBEVANUniformPointsInPolygons
            Case "SquareGridsInPolygons" : function_ = New LORBEVANSquareGridsInPolygons
            Case "CreateTilesExtent" : function_ = New LORBEVANCreateTilesExtent
            Case "CreateTilesOrigin" : function_ = New LORBEVANCreateTilesOrigin
            Case "PolygonsToEqualAreaCircles" : function_ = New LORBEVANPolygonsToEqualAreaCircles
            Case "DeleteMultipleFields" : function_ = New LORBEVANDeleteMultipleFields
            Case "CopyFields" : function_ = New LORBEVANCopyFields
            Case "ClosestFeatureDistance" : function_ = New LORBEVANClosestFeatureDistance
            Case "CreateFeatureClass" : function_ = New LORBEVANCreateFeatureClass
            Case "MoveShapes" : function_ = New LORBEVANMoveShapes
            Case "RotateShapes" : function_ = New LORBEVANRotateShapes
            Case "ScaleShapes" : function_ = New LORBEVANScaleShapes
            Case "RedefineFields" : function_ = New LORBEVANRedefineFields
            Case "Clip" : function_ = New LORBEVANClip
            Case "InterpolateZForPoints" : function_ = New LORBEVANInterpolateZForPoints
            Case "SnapPolygons" : function_ = New LORBEVANSnapPolygons
            Case "CleanPoints" : function_ = New LORBEVANCleanPoints
            Case "DissolvePolygons" : function_ = New LORBEVANDissolvePolygons
            Case "ConnectUnstructuredPoints" : function_ = New LORBEVANConnectUnstructuredPoints
            Case "ConnectToClosestPoint" : function_ = New LORBEVANConnectToClosestPoint
            Case "FindClosestPoint" : function_ = New LORBEVANFindClosestPoint
            Case "PolylineCharacteristics" : function_ = New LORBEVANPolylineCharacteristics
            Case "PolygonToMaxInscribedCircles" : function_ = New LORBEVANPolygonToMaxInscribedCircles
            Case "FlipPolylineZ" : function_ = New LORBEVANFlipPolylineZ
            Case "FieldMarkDuplicates" : function_ = New LORBEVANFieldMarkDuplicates
            ' Repeats the initial Nothing so the fall-through is explicit. The strings "XYToLine"
            ' and "Function48" end up here even though GetFunctionName and GetFunctionNames both
            ' handle them.
            Case Else : function_ = Nothing
        End Select
        ' Each call returns a distinct object, so two calls with the same name give two instances,
        ' and nothing set on one is seen on the other.
        Return function_
    End Function

    ''' <summary>
    ''' Returning Nothing means this factory supplies no environment settings of its own to
    ''' geoprocessing.
    ''' </summary>
    Private Function GetFunctionEnvironments() As IEnumGPEnvironment Implements IGPFunctionFactory.GetFunctionEnvironments
        Return Nothing
    End Function

    ''' <summary>
    ''' Resolves one tool string to its IGPName by choosing an integer index and passing it to
    ''' GetGPName from App.NameFactory; for example "CleanPolyline" becomes GetGPName(1). The index,
    ''' not the string, selects the name object. Pairing a string with the wrong index would
    ''' therefore hand back another tool's name object without any error.
    ''' </summary>
    Private Function GetFunctionName(ByVal Name As String) As IGPName Implements IGPFunctionFactory.GetFunctionName
        ' Not initialised at declaration. Each branch of the Select, Case Else included, assigns
        ' it before the return, so it is never read unassigned.
        Dim gpName As IGPName
        ' The indices are not positions in this list. The run 0 to 24 is followed by gaps, so
        ' "RenameField", the 27th case, uses index 30. Indices 25, 26, 28, 29, 34, 36, 137 and 138
        ' have no case at all.
        Select Case Name
            Case "CleanPolygon" : gpName = GetGPName(0)
            Case "CleanPolyline" : gpName = GetGPName(1)
            Case "Calculate" : gpName = GetGPName(2)
            Case "PointToPolyline" : gpName = GetGPName(3)
            Case "SmoothBezier" : gpName = GetGPName(4)
            Case "SmoothBSpline" : gpName = GetGPName(5)
            Case "SmoothTSpline" : gpName = GetGPName(6)
            Case "ExportNodes" : gpName = GetGPName(7)
            Case "BuildPolygons" : gpName = GetGPName(8)
            Case "CleanDangle" : gpName = GetGPName(9)
            Case "CleanPseudo" : gpName = GetGPName(10)
            Case "Generalize" : gpName = GetGPName(11)
            Case "Densify" : gpName = GetGPName(12)
            Case "Erase" : gpName = GetGPName(13)
            Case "PolygonToPolyline" : gpName = GetGPName(14)
            Case "PolylineToPoints" : gpName = GetGPName(15)
            Case "PolygonToPoints" : gpName = GetGPName(16)
            Case "PointsToPolygons" : gpName = GetGPName(17)
            Case "BuildPolygonZTIN" : gpName = GetGPName(18)
            Case "BuildThiessen" : gpName = GetGPName(19)
            Case "SpatialJoin" : gpName = GetGPName(20)
            Case "SplitByLocation" : gpName = GetGPName(21)
            Case "SplitByAttributes" : gpName = GetGPName(22)
            Case "CogoInverse" : gpName = GetGPName(23)
            Case "PointToPointZM" : gpName = GetGPName(24)
            ' "XYToLine" gets a name object here and index 27 is enumerated by GetFunctionNames.
            ' GetFunction, however, has no case for this string and returns Nothing for it.
            Case "XYToLine" : gpName = GetGPName(27)
            Case "RenameField" : gpName = GetGPName(30)
            Case "AttributeIndex" : gpName = GetGPName(31)
            Case "SpatialIndex" : gpName = GetGPName(32)
            Case "SelectAndExport" : gpName = GetGPName(33)
            Case "PointAngleAndPosition" : gpName = GetGPName(35)
            Case "CalculateArea" : gpName = GetGPName(37)
            Case "CalculateLength" : gpName = GetGPName(38)
            Case "Merge" : gpName = GetGPName(39)
            Case "TransferAttributes" : gpName = GetGPName(40)
            Case "SpiderDiagram" : gpName = GetGPName(41)
            Case "PointCoordinates" : gpName = GetGPName(42)
            Case "PolygonCoordinates" : gpName = GetGPName(43)
            Case "PolylineCoordinates" : gpName = GetGPName(44)
            Case "SplitPolylinesWithFCl" : gpName = GetGPName(45)
            Case "CleanGaps" : gpName = GetGPName(46)
            Case "Eliminate" : gpName = GetGPName(47)
            ' Same situation as XYToLine: index 48 is resolved and enumerated, but GetFunction has
            ' no "Function48" case.
            Case "Function48" : gpName = GetGPName(48)
            Case "SortShapes" : gpName = GetGPName(49)
            Case "OrderFields" : gpName = GetGPName(50)
            Case "BatchErase" : gpName = GetGPName(51)
            Case "BatchClip" : gpName = GetGPName(52)
            Case "MergeMulti" : gpName = GetGPName(53)
            Case "AdvancedMerge" : gpName = GetGPName(54)
            Case "PointIntersection" : gpName = GetGPName(55)
            Case "Renode" : gpName = GetGPName(56)
            Case "StationPoints" : gpName = GetGPName(57)
            Case "SnapPoints" : gpName = GetGPName(58)
            Case "SnapPolylines" : gpName = GetGPName(59)
            Case "BatchDropZM" : gpName = GetGPName(60)
            Case "GetZChars" : gpName = GetGPName(61)
            Case "PointGridOrigin" : gpName = GetGPName(62)
            Case "PointGridExtents" : gpName = GetGPName(63)
            Case "VectorGridExtents" : gpName = GetGPName(64)
            Case "VectorGridOrigin" : gpName = GetGPName(65)
            Case "RemoveDuplicates" : gpName = GetGPName(66)
            Case "AnalyzeTIN" : gpName = GetGPName(67)
            Case "InterpolateContours" : gpName = GetGPName(68)
            Case "ConvexHull" : gpName = GetGPName(69)
            Case "PolylineToPolygon" : gpName = GetGPName(70)
            Case "SymmetricalDifference" : gpName = GetGPName(71)
            Case "ThinPoints" : gpName = GetGPName(72)
            Case "FeaturesToEnvelopes" : gpName = GetGPName(73)
            Case "FeaturesToConvexPolygons" : gpName = GetGPName(74)
            Case "FeaturesToCircles" : gpName = GetGPName(75)
            Case "FeaturesToRectangles" : gpName = GetGPName(76)
            Case "GeneralizePolygons" : gpName = GetGPName(77)
            Case "SmoothPolygonsBSpline" : gpName = GetGPName(78)
            Case "AggregatePolygons" : gpName = GetGPName(79)
            Case "PartitionPolygons" : gpName = GetGPName(80)
            Case "CreateCenterlines" : gpName = GetGPName(81)
            Case "ConnectPoints" : gpName = GetGPName(82)
            Case "Ungenerate" : gpName = GetGPName(83)
            Case "ExportToGoogleEarth" : gpName = GetGPName(84)
            Case "ImportFromGoogle" : gpName = GetGPName(85)
            Case "ShapeToShapeZ" : gpName = GetGPName(86)
            Case "PointToMultipoint" : gpName = GetGPName(87)
            Case "DispersePoints" : gpName = GetGPName(88)
            Case "PolygonCharacteristics" : gpName = GetGPName(89)
            Case "PerpendicularsToPolylines" : gpName = GetGPName(90)
            Case "EsriTINToPolygonZ" : gpName = GetGPName(91)
            Case "RandomPointsOnPolylines" : gpName = GetGPName(92)
            Case "RandomPointsInPolygons" : gpName = GetGPName(93)
            Case "SplitPolylines" : gpName = GetGPName(94)
            Case "PolygonToPolylineAdvanced" : gpName = GetGPName(95)
            Case "CleanContourGaps" : gpName = GetGPName(96)
            Case "StationLines" : gpName = GetGPName(97)
            Case "LinesFromPointDirDist" : gpName = GetGPName(98)
            Case "PointsAlongPolylines" : gpName = GetGPName(99)
            Case "DropZM" : gpName = GetGPName(100)
            Case "PointsToPieSegments" : gpName = GetGPName(101)
            Case "SpiderLink" : gpName = GetGPName(102)
            Case "PointsToRectangles" : gpName = GetGPName(103)
            Case "FillPolygonHoles" : gpName = GetGPName(104)
            Case "ExplodeMultiPart" : gpName = GetGPName(105)
            Case "PolygonAdjacency" : gpName = GetGPName(106)
            Case "ReleaseLicense" : gpName = GetGPName(107)
            Case "CreateConcaveHull" : gpName = GetGPName(108)
            Case "CreateClusterPolygons" : gpName = GetGPName(109)
            Case "Allocate" : gpName = GetGPName(110)
            Case "MultipointsToPoints" : gpName = GetGPName(111)
            Case "FixGeometry" : gpName = GetGPName(112)
            Case "BufferPolylines" : gpName = GetGPName(113)
            Case "NearFeature" : gpName = GetGPName(114)
            Case "PolylineToMultipoint" : gpName = GetGPName(115)
            Case "MultipointToPolyline" : gpName = GetGPName(116)
            Case "PointsToRegularPolygons" : gpName = GetGPName(117)
            Case "PointGridsInPolygons" : gpName = GetGPName(118)
            Case "UniformPointsInPolygons" : gpName = GetGPName(119)
            Case "SquareGridsInPolygons" : gpName = GetGPName(120)
            Case "CreateTilesExtent" : gpName = GetGPName(121)
            Case "CreateTilesOrigin" : gpName = GetGPName(122)
            Case "PolygonsToEqualAreaCircles" : gpName = GetGPName(123)
            Case "DeleteMultipleFields" : gpName = GetGPName(124)
            Case "CopyFields" : gpName = GetGPName(125)
            Case "ClosestFeatureDistance" : gpName = GetGPName(126)
            Case "CreateFeatureClass" : gpName = GetGPName(127)
            Case "MoveShapes" : gpName = GetGPName(128)
            Case "RotateShapes" : gpName = GetGPName(129)
            Case "ScaleShapes" : gpName = GetGPName(130)
            Case "RedefineFields" : gpName = GetGPName(131)
            Case "Clip" : gpName = GetGPName(132)
            Case "InterpolateZForPoints" : gpName = GetGPName(133)
            Case "SnapPolygons" : gpName = GetGPName(134)
            Case "CleanPoints" : gpName = GetGPName(135)
            Case "DissolvePolygons" : gpName = GetGPName(136)
            ' The indices jump from 136 to 139. Neither 137 nor 138 is used anywhere in this
            ' class.
            Case "ConnectUnstructuredPoints" : gpName = GetGPName(139)
            Case "ConnectToClosestPoint" : gpName = GetGPName(140)
            Case "FindClosestPoint" : gpName = GetGPName(141)
            Case "PolylineCharacteristics" : gpName = GetGPName(142)
            Case "PolygonToMaxInscribedCircles" : gpName = GetGPName(143)
            Case "FlipPolylineZ" : gpName = GetGPName(144)
            Case "FieldMarkDuplicates" : gpName = GetGPName(145)
            ' Unknown and empty strings end here. So does Nothing passed as Name, because VB
            ' string comparison treats Nothing as an empty string and no case is empty.
            Case Else : gpName = Nothing
        End Select
        ' Whatever GetGPName produced is handed back unchecked, so this method adds no validation
        ' of its own.
        Return gpName
    End Function

    ''' <summary>
    ''' Builds the list of tool names this factory advertises, in the order of the Add calls below.
    ''' The indices must match the cases of GetFunctionName one for one. An index added here with no
    ''' case there has no string that resolves back to it, and a case whose index is left out here
    ''' is resolvable but not listed.
    ''' </summary>
    Private Function GetFunctionNames() As IEnumGPName Implements IGPFunctionFactory.GetFunctionNames
        Dim gpNames As IArray
        ' EnumGPNameClass is filled through its IArray interface and then returned as IEnumGPName.
        ' The same COM object implements both interfaces, which is why the IArray-typed variable
        ' can be handed back as the enumeration.
        gpNames = New EnumGPNameClass
        ' Each Add appends to the end of the array. In total 138 entries are added, the same 138
        ' indices GetFunctionName uses. That is two more than GetFunction can build: index 27 for
        ' XYToLine and index 48 for Function48.
        gpNames.Add(GetGPName(0)) '0
        gpNames.Add(GetGPName(1)) '1
        gpNames.Add(GetGPName(2)) '2
        gpNames.Add(GetGPName(3)) '3
        gpNames.Add(GetGPName(4)) '4
        gpNames.Add(GetGPName(5)) '5
        gpNames.Add(GetGPName(6)) '6
        gpNames.Add(GetGPName(7)) '7
        gpNames.Add(GetGPName(8)) '8
        gpNames.Add(GetGPName(9)) '9
        gpNames.Add(GetGPName(10)) '10
        gpNames.Add(GetGPName(11)) '11
        gpNames.Add(GetGPName(12)) '12
        gpNames.Add(GetGPName(13)) '13
        gpNames.Add(GetGPName(14)) '14
        gpNames.Add(GetGPName(15)) '15
        gpNames.Add(GetGPName(16)) '16
        gpNames.Add(GetGPName(17)) '17
        gpNames.Add(GetGPName(18)) '18
        gpNames.Add(GetGPName(19)) '19
        gpNames.Add(GetGPName(20)) '20
        gpNames.Add(GetGPName(21)) '21
        gpNames.Add(GetGPName(22)) '22
        gpNames.Add(GetGPName(23)) '23
        gpNames.Add(GetGPName(24)) '24
        ' Skips 25 and 26 and goes straight to 27, the index GetFunctionName gives "XYToLine".
        gpNames.Add(GetGPName(27)) '27
        ' 28 and 29 are skipped, so the next entry is 30, the "RenameField" index.
        gpNames.Add(GetGPName(30)) '30
        gpNames.Add(GetGPName(31)) '31
        gpNames.Add(GetGPName(32)) '32
        gpNames.Add(GetGPName(33)) '33
        ' 34 is skipped before this entry and 36 after it, the same gaps as in GetFunctionName.
        gpNames.Add(GetGPName(35)) '35
        gpNames.Add(GetGPName(37)) '37
        gpNames.Add(GetGPName(38)) '38
        gpNames.Add(GetGPName(39)) '39
        gpNames.Add(GetGPName(40)) '40
        gpNames.Add(GetGPName(41)) '41
        gpNames.Add(GetGPName(42)) '42
        gpNames.Add(GetGPName(43)) '43
        gpNames.Add(GetGPName(44)) '44
        gpNames.Add(GetGPName(45)) '45
        gpNames.Add(GetGPName(46)) '46
        gpNames.Add(GetGPName(47)) '47
        ' Index 48 is the "Function48" entry. It is listed here even though GetFunction returns
        ' Nothing for that string.
        gpNames.Add(GetGPName(48)) '48
        gpNames.Add(GetGPName(49)) '49
        gpNames.Add(GetGPName(50)) '50
        gpNames.Add(GetGPName(51)) '51
        gpNames.Add(GetGPName(52)) '52
        gpNames.Add(GetGPName(53)) '53
        gpNames.Add(GetGPName(54)) '54
        gpNames.Add(GetGPName(55)) '55
        gpNames.Add(GetGPName(56)) '56
        gpNames.Add(GetGPName(57)) '57
        gpNames.Add(GetGPName(58)) '58
        gpNames.Add(GetGPName(59)) '59
        gpNames.Add(GetGPName(60)) '60
        gpNames.Add(GetGPName(61)) '61
        gpNames.Add(GetGPName(62)) '62
        gpNames.Add(GetGPName(63)) '63
        gpNames.Add(GetGPName(64)) '64
        gpNames.Add(GetGPName(65)) '65
        gpNames.Add(GetGPName(66)) '66
        gpNames.Add(GetGPName(67)) '67
        gpNames.Add(GetGPName(68)) '68
        gpNames.Add(GetGPName(69)) '69
        gpNames.Add(GetGPName(70)) '70
        gpNames.Add(GetGPName(71)) '71
        gpNames.Add(GetGPName(72)) '72
        gpNames.Add(GetGPName(73)) '73
        gpNames.Add(GetGPName(74)) '74
        gpNames.Add(GetGPName(75)) '75
        gpNames.Add(GetGPName(76)) '76
        gpNames.Add(GetGPName(77)) '77
        gpNames.Add(GetGPName(78)) '78
        gpNames.Add(GetGPName(79)) '79
        gpNames.Add(GetGPName(80)) '80
        gpNames.Add(GetGPName(81)) '81
        gpNames.Add(GetGPName(82)) '82
        gpNames.Add(GetGPName(83)) '83
        gpNames.Add(GetGPName(84)) '84
        gpNames.Add(GetGPName(85)) '85
        gpNames.Add(GetGPName(86)) '86
        gpNames.Add(GetGPName(87)) '87
        gpNames.Add(GetGPName(88)) '88
        gpNames.Add(GetGPName(89)) '89
        gpNames.Add(GetGPName(90)) '90
        gpNames.Add(GetGPName(91)) '91
        gpNames.Add(GetGPName(92)) '92
        gpNames.Add(GetGPName(93)) '93
        gpNames.Add(GetGPName(94)) '94
        gpNames.Add(GetGPName(95)) '95
        gpNames.Add(GetGPName(96)) '96
        gpNames.Add(GetGPName(97)) '97
        gpNames.Add(GetGPName(98)) '98
        gpNames.Add(GetGPName(99)) '99
        gpNames.Add(GetGPName(100)) '100
        gpNames.Add(GetGPName(101)) '101
        gpNames.Add(GetGPName(102)) '102
        gpNames.Add(GetGPName(103)) '103
        gpNames.Add(GetGPName(104)) '104
        gpNames.Add(GetGPName(105)) '105
        gpNames.Add(GetGPName(106)) '106
        gpNames.Add(GetGPName(107)) '107
        gpNames.Add(GetGPName(108)) '108
        gpNames.Add(GetGPName(109)) '109
        gpNames.Add(GetGPName(110)) '110
        gpNames.Add(GetGPName(111)) '111
        gpNames.Add(GetGPName(112)) '112
        gpNames.Add(GetGPName(113)) '113
        gpNames.Add(GetGPName(114)) '114
        gpNames.Add(GetGPName(115)) '115
        gpNames.Add(GetGPName(116)) '116
        gpNames.Add(GetGPName(117)) '117
        gpNames.Add(GetGPName(118)) '118
        gpNames.Add(GetGPName(119)) '119
        gpNames.Add(GetGPName(120)) '120
        gpNames.Add(GetGPName(121)) '121
        gpNames.Add(GetGPName(122)) '122
        gpNames.Add(GetGPName(123)) '123
        gpNames.Add(GetGPName(124)) '124
        gpNames.Add(GetGPName(125)) '125
        gpNames.Add(GetGPName(126)) '126
        gpNames.Add(GetGPName(127)) '127
        gpNames.Add(GetGPName(128)) '128
        gpNames.Add(GetGPName(129)) '129
        gpNames.Add(GetGPName(130)) '130
        gpNames.Add(GetGPName(131)) '131
        gpNames.Add(GetGPName(132)) '132
        gpNames.Add(GetGPName(133)) '133
        gpNames.Add(GetGPName(134)) '134
        gpNames.Add(GetGPName(135)) '135
        gpNames.Add(GetGPName(136)) '136
        ' 137 and 138 are skipped, matching the jump in GetFunctionName. The last seven entries
        ' run from 139 to 145.
        gpNames.Add(GetGPName(139)) '139
        gpNames.Add(GetGPName(140)) '140
        gpNames.Add(GetGPName(141)) '141
        gpNames.Add(GetGPName(142)) '142
        gpNames.Add(GetGPName(143)) '143
        gpNames.Add(GetGPName(144)) '144
        gpNames.Add(GetGPName(145)) '145
        ' A new array is built on every call, so one caller consuming or releasing it does not
        ' affect later calls.
        Return gpNames
    End Function
End Class
End Namespace
