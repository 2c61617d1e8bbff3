Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace App
''' <summary>
''' The layers of the map the wizards work on: finding a layer by its name, the names of the layers a
''' wizard accepts (for its layer combos), the fields of a layer, and adding a result to the map.
''' </summary>
Module LayerLookup

    ''' <summary>The focus map of the application the commands were created in; Nothing before that.</summary>
    Friend Function FocusMap() As IMap
        If AppContext.MxApplication Is Nothing Then Return Nothing
        Dim pDoc As IMxDocument = TryCast(AppContext.MxApplication.Document, IMxDocument)
        Return If(pDoc Is Nothing, Nothing, pDoc.FocusMap)
    End Function

    ''' <summary>The valid layers of the focus map (those with their data), top first.</summary>
    Friend Function MapLayers() As List(Of ILayer)
        ' The list is built fresh on each call, so callers may change it freely. It comes back
        ' empty, never Nothing, when there is no focus map, which lets the LINQ lookups below
        ' simply return Nothing.
        Dim layers As New List(Of ILayer)
        Dim pMap As IMap = FocusMap()
        If pMap Is Nothing Then Return layers
        ' Walks from index 0 upward, so the list keeps the table of contents order with the top
        ' layer first. Only the map's top-level layers are visited, not layers nested inside a
        ' group layer.
        For i As Integer = 0 To pMap.LayerCount - 1
            ' Layers whose Valid is False (a broken data source) are left out here, so no lookup,
            ' name list or field query in this module ever sees them.
            If pMap.Layer(i).Valid Then layers.Add(pMap.Layer(i))
        Next
        Return layers
    End Function

    ''' <summary>The feature layer of the focus map with this name (the first from the top); Nothing when none has it.</summary>
    Public Function GrabLayer(ByVal sName As String) As IFeatureLayer
        ' OfType drops TIN, raster and other non-feature layers before the name test. When two
        ' feature layers share a name, FirstOrDefault returns the upper one. Every alias in the
        ' "Names of GrabLayer" region and every field query below rests on this one lookup.
        Return MapLayers().OfType(Of IFeatureLayer)().FirstOrDefault(Function(l) l.Name = sName)
    End Function

    ''' <summary>The TIN layer of the focus map with this name; Nothing when none has it.</summary>
    Public Function GetTinLayerFromName(ByVal sName As String) As ITinLayer
        ' Same search as GrabLayer but over TIN layers only, so a feature layer and a TIN layer
        ' with the same name never get in each other's way.
        Return MapLayers().OfType(Of ITinLayer)().FirstOrDefault(Function(l) l.Name = sName)
    End Function

    ''' <summary>
    ''' The names of the focus map's feature layers of the kind a wizard accepts, top first, for its
    ''' layer combo. The kind names a geometry: the hidden names of point, polyline, polygon and
    ''' multipoint, an esriGeometryType, or a word such as "Points", "GeometryPoint", "esriGeometryPolygon",
    ''' "Line" or "Network" (lines), eFeatPolygon. Any other kind (all layers, "") takes every feature layer.
    ''' </summary>
    Public Function GetLayerNames(ByVal kind As Object) As Collection
        ' Resolved once before the loop, and esriGeometryNull here means no filter. Example: kind
        ' "Line" gives esriGeometryPolyline, so only polyline layers are named. Kind "" or Nothing
        ' gives esriGeometryNull, so every valid feature layer is named.
        Dim shape As esriGeometryType = KindGeometry(kind)
        Dim names As New Collection
        ' Names go into a VB Collection without keys, so two layers with the same name both
        ' appear, in map order, at positions counted from 1.
        For Each pLayer As IFeatureLayer In MapLayers().OfType(Of IFeatureLayer)()
            ' ShapeType is compared exactly, so a multipoint layer does not pass a point filter
            ' and a polyline filter leaves out polygons.
            If shape = esriGeometryType.esriGeometryNull OrElse pLayer.FeatureClass.ShapeType = shape Then names.Add(pLayer.Name)
        Next
        Return names
    End Function

    ''' <summary>The geometry a layer kind names; esriGeometryNull when it names none.</summary>
    Private Function KindGeometry(ByVal kind As Object) As esriGeometryType
        ' Nothing is taken as all layers before anything calls ToString on it.
        If kind Is Nothing Then Return esriGeometryType.esriGeometryNull
        ' FieldHelper.ParseGeometryType gets the first try. The word search below runs only when
        ' it returns esriGeometryNull.
        Dim shape As esriGeometryType = FieldHelper.ParseGeometryType(kind)
        If shape <> esriGeometryType.esriGeometryNull Then Return shape
        ' Uppercased with the invariant culture, so "Points", "points" and "POINTS" match the same
        ' word whatever the machine's culture.
        Dim s As String = kind.ToString().ToUpperInvariant()
        ' Order matters because Contains takes the first hit. "MULTIPOINT" contains "POINT", so
        ' multipoint is tested before point; otherwise "esriGeometryMultipoint" would give
        ' esriGeometryPoint. "NETWORK" maps to polyline just as "LINE" does.
        For Each word In {("MULTIPOINT", esriGeometryType.esriGeometryMultipoint), ("POLYGON", esriGeometryType.esriGeometryPolygon),
                          ("LINE", esriGeometryType.esriGeometryPolyline), ("NETWORK", esriGeometryType.esriGeometryPolyline),
                          ("POINT", esriGeometryType.esriGeometryPoint)}
            ' Example: "GeometryPoint" becomes "GEOMETRYPOINT". It misses MULTIPOINT, POLYGON,
            ' LINE and NETWORK, then matches POINT, giving esriGeometryPoint. "All layers" matches
            ' no word and falls through to esriGeometryNull.
            If s.Contains(word.Item1) Then Return word.Item2
        Next
        Return esriGeometryType.esriGeometryNull
    End Function

    ''' <summary>The names of the focus map's TIN layers (the kind the wizard passes is that of TINs).</summary>
    Public Function ReadListLayersTIN(ByVal kind As Object) As Collection
        ' The kind argument is never read. Every valid top-level TIN layer is listed, top first,
        ' with duplicate names kept.
        Dim names As New Collection
        For Each pLayer As ITinLayer In MapLayers().OfType(Of ITinLayer)()
            names.Add(pLayer.Name)
        Next
        Return names
    End Function

    ''' <summary>Adds a layer showing the feature class on top of the map and redraws it.</summary>
    Public Sub AddFeatureClassToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        ' A missing feature class or map is ignored without an error, so the alias Subs below can
        ' pass on whatever they are given.
        If pFC Is Nothing OrElse pMap Is Nothing Then Return
        ' Written out in full because inside this module the bare name FeatureLayer binds to the
        ' module's own FeatureLayer function, not to the Carto class.
        Dim pLayer As IFeatureLayer = New ESRI.ArcGIS.Carto.FeatureLayer
        pLayer.FeatureClass = pFC
        pMap.AddLayer(pLayer)
        ' For a map object that does not implement IActiveView the refresh is skipped without an
        ' error. The layer has already been added either way.
        If TypeOf pMap Is IActiveView Then CType(pMap, IActiveView).Refresh()
    End Sub

    ''' <summary>Where the named layer's feature class is stored (its workspace and name); "" when no layer has the name.</summary>
    Public Function GetLayerSource(ByVal sName As String) As String
        ' Goes through GrabLayer, so only valid top-level feature layers can be found.
        ' FieldHelper.GetFCLocation decides the text for a found layer.
        Dim pLayer As IFeatureLayer = GrabLayer(sName)
        Return If(pLayer Is Nothing, "", FieldHelper.GetFCLocation(pLayer.FeatureClass))
    End Function

#Region "Fields"
    ''' <summary>The names of the named layer's fields; empty when no layer has the name.</summary>
    Public Function GetLayerFields(ByVal sName As String) As Collection
        Dim names As New Collection
        Dim pLayer As IFeatureLayer = GrabLayer(sName)
        ' A missing layer gives an empty Collection, not Nothing, so a caller can fill its combo
        ' without a check.
        If pLayer Is Nothing Then Return names
        ' Every field is listed in the class's own field order, including the object id and shape
        ' fields. Callers that want only attribute fields must filter them out.
        For i As Integer = 0 To pLayer.FeatureClass.Fields.FieldCount - 1
            names.Add(pLayer.FeatureClass.Fields.Field(i).Name)
        Next
        Return names
    End Function

    ''' <summary>The field of the named layer; Nothing when the layer or the field is missing.</summary>
    Private Function LayerField(ByVal sLayer As String, ByVal sField As String) As IField
        Dim pLayer As IFeatureLayer = GrabLayer(sLayer)
        If pLayer Is Nothing Then Return Nothing
        ' FindField returns -1 for a name it cannot find, which the next line turns into Nothing.
        ' Callers see only Nothing, not whether the layer or the field was missing.
        Dim i As Integer = pLayer.FeatureClass.Fields.FindField(sField)
        Return If(i < 0, Nothing, pLayer.FeatureClass.Fields.Field(i))
    End Function

    ''' <summary>
    ''' How a field's values can be combined: ResourceLoader.ane(129895) for a numeric field,
    ''' ResourceLoader.ane(129902) for a text field (the two the wizards compare), the basic type name
    ''' for any other field, "" when the layer or the field is missing.
    ''' </summary>
    Public Function GetFieldValueKind(ByVal sLayer As String, ByVal sField As String) As String
        Dim pField As IField = LayerField(sLayer, sField)
        If pField Is Nothing Then Return ""
        ' Only the four numeric types and String get the two resource texts. Date, OID, Geometry
        ' and the rest fall through to the basic type.
        Select Case pField.Type
            Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                Return ResourceLoader.ane(129895)
            Case esriFieldType.esriFieldTypeString
                Return ResourceLoader.ane(129902)
            Case Else
                ' Looks the layer and field up a second time, through
                ' getcorrespondingBasicFieldType. Example: a date field returns "Date".
                Return getcorrespondingBasicFieldType(sLayer, sField)
        End Select
    End Function
    ''' <summary>
    ''' Gives the same result as GetFieldValueKind for every input; it only passes the arguments on.
    ''' </summary>
    Public Function displaysOptions(ByVal sLayer As String, ByVal sField As String) As String
        Return GetFieldValueKind(sLayer, sField)
    End Function

    ''' <summary>
    ''' The basic type of a field of the named layer: "Integer", "Double", "String", "Date", "OID",
    ''' "Geometry" or the type's own name; "" when the layer or the field is missing.
    ''' </summary>
    Public Function getcorrespondingBasicFieldType(ByVal sLayer As String, ByVal sField As String) As String
        Dim pField As IField = LayerField(sLayer, sField)
        ' "" stands for both a missing layer and a missing field.
        If pField Is Nothing Then Return ""
        Select Case pField.Type
            Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger : Return "Integer"
            Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble : Return "Double"
            ' The remaining types use the enum name with its prefix cut off. esriFieldTypeDate
            ' becomes "Date", esriFieldTypeOID "OID", esriFieldTypeGeometry "Geometry", and
            ' esriFieldTypeBlob "Blob".
            Case Else : Return pField.Type.ToString().Replace("esriFieldType", "")
        End Select
    End Function

    ''' <summary>
    ''' The dissolve wizard's kind of a field, which picks its rule list: "DATE" (smallest, largest)
    ''' for a number or a date, "ID" (last) for text or the object id, else its basic type.
    ''' </summary>
    Public Function Layer_Field_Type(ByVal sLayer As String, ByVal sField As String) As String
        Dim pField As IField = LayerField(sLayer, sField)
        If pField Is Nothing Then Return ""
        ' This test must come before the range test. The esriFieldType values run SmallInteger 0,
        ' Integer 1, Single 2, Double 3, String 4, Date 5, OID 6. String therefore lies inside the
        ' "<= Date" range and would otherwise come out as "DATE".
        If pField.Type = esriFieldType.esriFieldTypeOID OrElse pField.Type = esriFieldType.esriFieldTypeString Then Return "ID"
        ' Example: Double (3) is at most Date (5), so it gives "DATE". Geometry (7) is above Date
        ' and falls to the basic type, "Geometry".
        If pField.Type <= esriFieldType.esriFieldTypeDate Then Return "DATE"
        Return getcorrespondingBasicFieldType(sLayer, sField)
    End Function
#End Region

    ' The wizards find a layer by name under these names as well; each gives GrabLayer.
#Region "Names of GrabLayer"
    ''' <summary>
    ''' This one-argument Function shares its name with a two-argument Sub in the
    ''' AddFeatureClassToMap region. VB picks between them by the arguments: a call with a name
    ''' returns a layer, and a call with a class and a map adds one.
    ''' </summary>
    Public Function returnFeatureLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    ''' <summary>
    ''' Like every name in this region, it returns Nothing when no valid top-level feature layer has
    ''' the name. TIN layers are never returned here; GetTinLayerFromName finds those.
    ''' </summary>
    Public Function GetLayerByName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetFeatureLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetFeatureLayerByName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetLayerFromList(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function FindLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function FindLayerByName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function gFLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    ''' <summary>
    ''' Matches on the layer's Name through GrabLayer, the same test used by every other name in
    ''' this region.
    ''' </summary>
    Public Function GetFeatureClassByAlias(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function getFeatureLayer_reload(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function ReturnLayerForName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function getFeatureLayerFromName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function ReturnLayerByName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetLayer_Containing_Objectclass(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function FeatureLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function RetrieveLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function ET_GetFeatureLayerFromName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetLayerFromName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function getFeatureLayeFromMap(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function returnCMBLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function Layer_Input(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetSourceLayerForLayerCombo(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function getFeatLayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GetLayerFromTOC(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function loadLayerByName(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function GET_UTILITYNETWORKLAYERS(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function Pick_Featurelayer_from_Combobox(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
    Public Function returnFCESRIlayer(ByVal sName As String) As IFeatureLayer
        Return GrabLayer(sName)
    End Function
#End Region

    ' The wizards fill their layer combos under these names as well; each gives GetLayerNames.
#Region "Names of GetLayerNames"
    ''' <summary>
    ''' Each name here hands its kind to GetLayerNames unchanged, so only the kind decides which
    ''' layers are listed. Called with "" or Nothing, any of them lists every valid feature layer.
    ''' </summary>
    Public Function returnLayerCollection(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayerList(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayerKeys(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    ''' <summary>
    ''' The listed shapes come from the kind, not from this name. Example: GetPolygonLayers("Line")
    ''' lists polyline layers.
    ''' </summary>
    Public Function GetPolygonLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetETPolygonLayersName(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayerNamesByType(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function getPoygonLayer(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function collectLayerNames(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayersByType(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayerByTypeNoSelection(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function LoadFeatLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function gMakeLayerList(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function getListOfPolygonClasses(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetCoordSystemsForCombo(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function CollectionLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetCollection(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function FeatureLayersFromMapFromName(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetInputLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetAllFeatureLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayersByShapeType(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function ET_GetAllLineLayerNames(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetClassesForShapeFile(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetFeatureLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function FeatureLayersInMapOrd(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function getFLayerNamefromMap(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function Selection_Colect(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function getMaplayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayerNamesByKind(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function listFeatureClasses(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GET_UTILITYNETWORKLAYERS_FC(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function CollectLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function CollectFCinWS(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function InitLayerCombos(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function InitCombos(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function pageLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayersNames(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function FillComboFI(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function FillCollectionWithLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function listPointLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayerCollection(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    ''' <summary>The polygon layers' names, whatever the kind (its caller passes a hidden text).</summary>
    Public Function getPolyLayColl(ByVal kind As Object) As Collection
        ' The kind argument is ignored and a boxed esriGeometryPolygon is passed instead. If
        ' FieldHelper.ParseGeometryType returns esriGeometryNull for it, the word search still
        ' finds "POLYGON" in its text "esriGeometryPolygon", so the filter is polygon either way.
        Return GetLayerNames(esriGeometryType.esriGeometryPolygon)
    End Function
    Public Function GetLayersFromCurrentView(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLineLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetFeatureLayersByShapeType(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function ListValidFeatureLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function FillPolygonLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function returnListOfLayersOfType(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function getPolygonLayer(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function ExtractStringFromEntireLayerList(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetLayersToTreeView(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function GetListOfLayers(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
    Public Function ReadFromTable(ByVal kind As Object) As Collection
        Return GetLayerNames(kind)
    End Function
#End Region

    ' The wizards add their result to the map under these names as well; each calls AddFeatureClassToMap.
#Region "Names of AddFeatureClassToMap"
    ''' <summary>
    ''' Each name here passes its two arguments through unchanged, so all of them share
    ''' AddFeatureClassToMap's Nothing guard. A new layer is added on every call, even for a class
    ''' the map already shows.
    ''' </summary>
    Public Sub addLayerToArcMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddLayerToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddResultLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub Add2Map(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub DrawLayersOnView(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub LoadDataIntoMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddFCtoMapAsGroupLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddFeatureLayerToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddResultToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub addLayerFromClassObject(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub DataLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub ET_AddLayerToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddLayerToMap_Method(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub RefreshNewLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub UpdateFeatureLayers(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddLayerFromFile(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub addgr2lay(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    ''' <summary>
    ''' Being a Sub, this overload returns nothing. A call with only a name reaches the
    ''' returnFeatureLayer function in the GrabLayer region instead.
    ''' </summary>
    Public Sub returnFeatureLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddFeatLayer02(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub DisplayInMXD(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub MapAddFeatureLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub LoadResultIntoArcMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub ADD_TO_MAP(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub WaitForGeoProcessFinished(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub createLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub loadFeatureClassInTheMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub ShowFileOnMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub showLayerName(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub LoadLayer2(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub Create_Simple_Result(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub addShapeToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub RemoveLayerFromMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub zoomToLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub addFCtoMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddFClassToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub addFeatureClass(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddFClassToDisplay(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddDataToTOC(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddLayerFromFeatureClass(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddFeatureClassLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub gAddToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub AddGdbObjectClassTable(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub MxDocumentAddLayer(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub subLoadInternalShapeFileInActualView(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub PutQualityLayerOnTOCDisplay(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub addFCtoTOC(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
    Public Sub LoadFeatureClassToMap(ByVal pFC As IFeatureClass, ByVal pMap As IMap)
        AddFeatureClassToMap(pFC, pMap)
    End Sub
#End Region

End Module

''' <summary>The result forms list the map's layers through this name as well.</summary>
Module ShapeLoader
    ''' <summary>
    ''' Qualified with the module name because the call crosses modules. It reaches the same
    ''' GetLayerNames, so it lists the same names as the LayerLookup aliases for the same kind.
    ''' </summary>
    Public Function list_graphic_layers(ByVal kind As Object) As Collection
        Return LayerLookup.GetLayerNames(kind)
    End Function
End Module
End Namespace 'App
