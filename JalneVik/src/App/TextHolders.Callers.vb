' Text holders the callers read under these names and the keyed text sources they read through.
' No text is decoded or written out: each answers as ResourceLoader does, from its own name, except
' where another part must match it (the geometry and workspace kinds, number formats, the version).
Imports App

Namespace App
''' <summary>
''' Texts read by key or number, as a ResourceManager hands them out (GetString(key), or obj(key));
''' each is a placeholder as ResourceLoader gives it, made from the group and the key alone.
''' </summary>
Friend Class KeyedTexts
    ''' <summary>
    ''' Prefix joined in front of every key. It is empty for rm and for the ResourceAccess instance,
    ''' so their keys pass through as given. ETFNEnv sets it to the number followed by a dot. The
    ''' field is ReadOnly, so an instance keeps its group for its whole life.
    ''' </summary>
    Private ReadOnly mGroup As String
    ''' <summary>
    ''' With the default group, an instance reads the same key text a caller would pass to
    ''' ResourceLoader.GetString as a string. ETFNEnv is the only shown caller that passes a group.
    ''' </summary>
    Friend Sub New(Optional ByVal group As String = "")
        ' Stored exactly as given, with nothing added. Any separator between group and key must
        ' already be part of the group, which is why ETFNEnv puts the dot in itself.
        mGroup = group
    End Sub
    ''' <summary>
    ''' The key is joined to the group with &amp;, so a number becomes its decimal text before the
    ''' lookup. Group "" with key 129682 gives "129682", and group "5." with key 7 gives "5.7". A
    ''' Nothing key adds nothing, leaving just the group, such as "5.". ResourceLoader.GetString
    ''' therefore always gets a String from here, unlike msg and ET_LanguageString, which pass their
    ''' argument on unchanged.
    ''' </summary>
    Friend Function GetString(ByVal key As Object) As String
        ' Nothing is cached: each call goes to ResourceLoader again, so indexing the same key
        ' twice looks it up twice.
        Return ResourceLoader.GetString(mGroup & key)
    End Function
    ''' <summary>
    ''' Default property, so a source can be indexed directly. Both rm("gnMsg0") and
    ''' ETFNEnv(3)("Title") end up in GetString and follow the same group rule.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal key As Object) As String
        Get
            ' Get only, so a source hands texts out but cannot store one under a key.
            Return GetString(key)
        End Get
    End Property
    ''' <summary>The files read the same texts by number under this name too.</summary>
    Friend Function GetETParameter(ByVal n As Object) As String
        ' Adds no behaviour of its own. GetString turns a numeric n into text, so
        ' GetETParameter(42) and GetString("42") read the same key on the same instance.
        Return GetString(n)
    End Function
    ''' <summary>Some tools reach the texts through a processor and its resource manager: both are this source.</summary>
    Friend ReadOnly Property pProcessor() As KeyedTexts
        Get
            ' Returning the same instance keeps the group, so
            ' pProcessor.pResourceManager.GetString(k) on a source from ETFNEnv(2) still reads
            ' "2." & k. A chain of these properties of any length ends back at this object.
            Return Me
        End Get
    End Property
    Friend ReadOnly Property pResourceManager() As KeyedTexts
        Get
            ' Same object again, so asking for a resource manager and then indexing it reads
            ' exactly what indexing this source directly would.
            Return Me
        End Get
    End Property
End Class

''' <summary>Graphic element kinds, symbol kinds and selection options; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module mod11c
    ''' <summary>
    ''' Each field in a module gets its value when the module is first used, in declaration order,
    ''' with one GetString call per field. NameOf gives the field's own simple name, so this field
    ''' reads the key "gs_AddEdObNew". Renaming a field therefore changes the key it reads.
    ''' </summary>
    Friend ReadOnly gs_AddEdObNew As String = ResourceLoader.GetString(NameOf(gs_AddEdObNew))
    Friend ReadOnly gs_DrCircle As String = ResourceLoader.GetString(NameOf(gs_DrCircle))
    Friend ReadOnly gs_DrGroup As String = ResourceLoader.GetString(NameOf(gs_DrGroup))
    Friend ReadOnly gs_DrImage As String = ResourceLoader.GetString(NameOf(gs_DrImage))
    Friend ReadOnly gs_DrInk As String = ResourceLoader.GetString(NameOf(gs_DrInk))
    Friend ReadOnly gs_DrLine As String = ResourceLoader.GetString(NameOf(gs_DrLine))
    Friend ReadOnly gs_DrMarker As String = ResourceLoader.GetString(NameOf(gs_DrMarker))
    Friend ReadOnly gs_DrOval As String = ResourceLoader.GetString(NameOf(gs_DrOval))
    Friend ReadOnly gs_DrPlaceHolder As String = ResourceLoader.GetString(NameOf(gs_DrPlaceHolder))
    Friend ReadOnly gs_DrRectangle As String = ResourceLoader.GetString(NameOf(gs_DrRectangle))
    Friend ReadOnly gs_DrText As String = ResourceLoader.GetString(NameOf(gs_DrText))
    ''' <summary>
    ''' The three symbol kinds read their own names just as the drawing kinds above do. Once read, a
    ''' ReadOnly module field cannot be assigned again, so each text stays fixed for the rest of the
    ''' session.
    ''' </summary>
    Friend ReadOnly gs_EditSymbolArea As String = ResourceLoader.GetString(NameOf(gs_EditSymbolArea))
    Friend ReadOnly gs_EditSymbolLine As String = ResourceLoader.GetString(NameOf(gs_EditSymbolLine))
    Friend ReadOnly gs_EditSymbolMarker As String = ResourceLoader.GetString(NameOf(gs_EditSymbolMarker))
    Friend ReadOnly gs_En_AllGraphics As String = ResourceLoader.GetString(NameOf(gs_En_AllGraphics))
    ''' <summary>
    ''' Last of the graphic texts. Using any one field of mod11c fills all sixteen in the same pass.
    ''' </summary>
    Friend ReadOnly gs_ETG_SelectionName As String = ResourceLoader.GetString(NameOf(gs_ETG_SelectionName))
End Module

''' <summary>Texts of ShapeWizardForm2; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ShapeWizardTexts
    ''' <summary>
    ''' ShapeWizardForm2 passes this text to LayerLookup.CollectionLayers to choose which layers
    ''' fill its combo box.
    ''' </summary>
    Friend ReadOnly LZ1 As String = ResourceLoader.GetString(NameOf(LZ1))
    ''' <summary>
    ''' fps1 and fps2 are the message and the title of the box ShapeWizardForm2 shows when that
    ''' lookup returns no collection or an empty one.
    ''' </summary>
    Friend ReadOnly fps1 As String = ResourceLoader.GetString(NameOf(fps1))
    Friend ReadOnly fps2 As String = ResourceLoader.GetString(NameOf(fps2))
    ''' <summary>
    ''' First item ShapeWizardForm2 adds to its combo box, at index 0. Because of it, each layer
    ''' lands at the index equal to its one-based position in the collection.
    ''' </summary>
    Friend ReadOnly fp6 As String = ResourceLoader.GetString(NameOf(fp6))
    ''' <summary>
    ''' Help text ShapeWizardForm2 assigns to its first wizard page once the combo box is filled.
    ''' </summary>
    Friend ReadOnly fpp2 As String = ResourceLoader.GetString(NameOf(fpp2))
End Module
End Namespace

Namespace VelriVan
''' <summary>
''' Task, join, unit and message texts of the API checks; each is a placeholder as ResourceLoader gives
''' it. The class kinds match NativeMethods.ReturnObjectClassType: a polygon class, and the point class
''' that the proximity and spider tools take.
''' </summary>
Friend Module ETGlobals
    ''' <summary>
    ''' Reads numeric key 16459, the same key as KindTexts.GEOMETRY_POINT and
    ''' GridTexts.g_ksShapeTypePoint. Changing the number in one of these fields breaks any
    ''' comparison that relies on the three reading the same key.
    ''' </summary>
    Friend ReadOnly csFeatureClass As String = ResourceLoader.GetString(16459)
    ''' <summary>
    ''' Key 9171 is shared in the same way with GEOMETRY_POLYGON and g_ksShapeTypePolygon.
    ''' </summary>
    Friend ReadOnly csPolygonFC As String = ResourceLoader.GetString(9171)
    ''' <summary>
    ''' Every other key in this module is the field's own name, so csAcres reads "csAcres". The area
    ''' units through csSquareYards follow the same rule.
    ''' </summary>
    Friend ReadOnly csAcres As String = ResourceLoader.GetString(NameOf(csAcres))
    Friend ReadOnly csAddOIDCopyField As String = ResourceLoader.GetString(NameOf(csAddOIDCopyField))
    Friend ReadOnly csAddXYCoordinates As String = ResourceLoader.GetString(NameOf(csAddXYCoordinates))
    Friend ReadOnly csBuildNewAttributeIndex As String = ResourceLoader.GetString(NameOf(csBuildNewAttributeIndex))
    Friend ReadOnly csCalculateArea As String = ResourceLoader.GetString(NameOf(csCalculateArea))
    Friend ReadOnly csCalculateDistance As String = ResourceLoader.GetString(NameOf(csCalculateDistance))
    Friend ReadOnly csCalculateField As String = ResourceLoader.GetString(NameOf(csCalculateField))
    Friend ReadOnly csCalculateGeometry As String = ResourceLoader.GetString(NameOf(csCalculateGeometry))
    Friend ReadOnly csCalculateLinkAttributes As String = ResourceLoader.GetString(NameOf(csCalculateLinkAttributes))
    Friend ReadOnly csCalculateProperty As String = ResourceLoader.GetString(NameOf(csCalculateProperty))
    Friend ReadOnly csCalculateRatioLayer As String = ResourceLoader.GetString(NameOf(csCalculateRatioLayer))
    Friend ReadOnly csCalculateValues As String = ResourceLoader.GetString(NameOf(csCalculateValues))
    Friend ReadOnly csDefault As String = ResourceLoader.GetString(NameOf(csDefault))
    Friend ReadOnly csDefineProjection As String = ResourceLoader.GetString(NameOf(csDefineProjection))
    Friend ReadOnly csETProximity As String = ResourceLoader.GetString(NameOf(csETProximity))
    Friend ReadOnly csFAlias_NT_DBL As String = ResourceLoader.GetString(NameOf(csFAlias_NT_DBL))
    Friend ReadOnly csHectares As String = ResourceLoader.GetString(NameOf(csHectares))
    Friend ReadOnly csInFC As String = ResourceLoader.GetString(NameOf(csInFC))
    Friend ReadOnly csInSpatialJoinType As String = ResourceLoader.GetString(NameOf(csInSpatialJoinType))
    Friend ReadOnly csManyToMany As String = ResourceLoader.GetString(NameOf(csManyToMany))
    Friend ReadOnly csManyToOne As String = ResourceLoader.GetString(NameOf(csManyToOne))
    Friend ReadOnly csNearFeature As String = ResourceLoader.GetString(NameOf(csNearFeature))
    Friend ReadOnly csOneToMany As String = ResourceLoader.GetString(NameOf(csOneToMany))
    Friend ReadOnly csOneToOne As String = ResourceLoader.GetString(NameOf(csOneToOne))
    Friend ReadOnly csRecalculateCustomRasterStats As String = ResourceLoader.GetString(NameOf(csRecalculateCustomRasterStats))
    Friend ReadOnly csSTJ_closest As String = ResourceLoader.GetString(NameOf(csSTJ_closest))
    Friend ReadOnly csSpatialJoin As String = ResourceLoader.GetString(NameOf(csSpatialJoin))
    Friend ReadOnly csSpiderDiagram As String = ResourceLoader.GetString(NameOf(csSpiderDiagram))
    Friend ReadOnly csSpiderDiagramAttributeLink As String = ResourceLoader.GetString(NameOf(csSpiderDiagramAttributeLink))
    Friend ReadOnly csSquareFeet As String = ResourceLoader.GetString(NameOf(csSquareFeet))
    Friend ReadOnly csSquareKilometers As String = ResourceLoader.GetString(NameOf(csSquareKilometers))
    Friend ReadOnly csSquareMeters As String = ResourceLoader.GetString(NameOf(csSquareMeters))
    Friend ReadOnly csSquareMiles As String = ResourceLoader.GetString(NameOf(csSquareMiles))
    Friend ReadOnly csSquareYards As String = ResourceLoader.GetString(NameOf(csSquareYards))
End Module
End Namespace

Namespace JalneVik
''' <summary>The keyed text sources the wizards and tools read through; each text is a placeholder as ResourceLoader gives it.</summary>
Friend Module TextSources
    ''' <summary>
    ''' The one shared source with no group. The aliases m_resourceManager, pub_ETPara, sVelriVan
    ''' and modGlobals.m_Language all hold this same instance, so they all read identical keys.
    ''' </summary>
    Friend ReadOnly rm As New KeyedTexts
    ''' <summary>
    ''' Module fields are set top to bottom, so rm already holds its instance when this line copies
    ''' it. Placed above rm's declaration, this field would copy Nothing.
    ''' </summary>
    Friend ReadOnly m_resourceManager As KeyedTexts = rm
    ''' <summary>
    ''' The aliases copy the reference, not the object: all of these names reach the one instance
    ''' created for rm, with its empty group.
    ''' </summary>
    Friend ReadOnly pub_ETPara As KeyedTexts = rm
    Friend ReadOnly sVelriVan As KeyedTexts = rm
    ''' <summary>
    ''' Hands n to ResourceLoader.GetString unchanged, with no group. An Integer therefore arrives
    ''' as a number, not as the text a KeyedTexts source would build from it.
    ''' </summary>
    Friend Function msg(ByVal n As Object) As String
        Return ResourceLoader.GetString(n)
    End Function
    ''' <summary>
    ''' Same lookup as msg under another name: no group and no conversion of the key.
    ''' </summary>
    Friend Function ET_LanguageString(ByVal key As Object) As String
        Return ResourceLoader.GetString(key)
    End Function
    ''' <summary>The display name and the name of the tool with the id p; they differ from each other.</summary>
    Friend Function Tool_DisplayName(ByVal p As Object) As String
        ' NameOf(Tool_DisplayName) is "Tool_DisplayName", so id 7 reads "Tool_DisplayName7", while
        ' Tool_Name(7) reads "Tool_Name7". The different prefixes are what keep the two texts
        ' apart for the same id.
        Return ResourceLoader.GetString(NameOf(Tool_DisplayName) & p)
    End Function
    Friend Function Tool_Name(ByVal p As Object) As String
        Return ResourceLoader.GetString(NameOf(Tool_Name) & p)
    End Function
    ''' <summary>The message of the unregistered product, as SharedDefinitions holds it.</summary>
    Friend Function UnlicensedMessage() As String
        ' Reads SharedDefinitions on each call instead of storing the text, so it gives whatever
        ' that member holds at the time of the call.
        Return SharedDefinitions.NotLicensedMessage
    End Function
    ''' <summary>
    ''' Unlike UnlicensedMessage, this value is copied once, when TextSources is first used. Every
    ''' later read of gETGWVersion returns that copy.
    ''' </summary>
    Friend ReadOnly gETGWVersion As String = SharedDefinitions.ReleaseNumber
End Module

''' <summary>Texts read by group and key: ETFNEnv(n)(key).</summary>
Friend Module ModuleConstantEnv
    ''' <summary>
    ''' Builds a new source on each call whose group is n followed by a dot. ETFNEnv(12)("Caption")
    ''' reads "12.Caption", and ETFNEnv(-1)(3) reads "-1.3". Callers may keep the returned source,
    ''' since its group never changes.
    ''' </summary>
    Friend Function ETFNEnv(ByVal n As Integer) As KeyedTexts
        Return New KeyedTexts(n & ".")
    End Function
End Module

''' <summary>The keys of texts that translate reads; each text is a placeholder as ResourceLoader gives it.</summary>
Friend Module ModuleGeo
    ''' <summary>
    ''' Takes a String and adds no group, so a key from the constants below reaches ResourceLoader
    ''' exactly as written.
    ''' </summary>
    Friend Function translate(ByVal key As String) As String
        Return ResourceLoader.GetString(key)
    End Function
    ''' <summary>
    ''' Const values are fixed at compile time and copied into each caller. NameOf makes each value
    ''' equal to the constant's own name, so translate(STRform18msgbox) reads the key
    ''' "STRform18msgbox".
    ''' </summary>
    Friend Const STRform18msgbox As String = NameOf(STRform18msgbox)
    Friend Const STRform18msgbox2 As String = NameOf(STRform18msgbox2)
    Friend Const STRform18progress As String = NameOf(STRform18progress)
    Friend Const STRform18progressLab2 As String = NameOf(STRform18progressLab2)
    Friend Const STRform37text As String = NameOf(STRform37text)
    Friend Const STRform37type As String = NameOf(STRform37type)
    Friend Const STRform40Const As String = NameOf(STRform40Const)
    Friend Const STRform40text As String = NameOf(STRform40text)
    Friend Const STRform40type As String = NameOf(STRform40type)
    ''' <summary>
    ''' The digits in these generic names are only part of the key text. Nothing here parses them as
    ''' numbers.
    ''' </summary>
    Friend Const STRformGeneric120 As String = NameOf(STRformGeneric120)
    Friend Const STRformGeneric60 As String = NameOf(STRformGeneric60)
    Friend Const STRformGeneric80 As String = NameOf(STRformGeneric80)
    Friend Const STRformGeneric94 As String = NameOf(STRformGeneric94)
    Friend Const STRmsgBox2 As String = NameOf(STRmsgBox2)
    Friend Const STRmsgBox2Form As String = NameOf(STRmsgBox2Form)
    Friend Const STRmsgBox34 As String = NameOf(STRmsgBox34)
    Friend Const STRmsgBox40 As String = NameOf(STRmsgBox40)
    Friend Const STRmsgBoxExit As String = NameOf(STRmsgBoxExit)
    Friend Const STRmsgBoxExit2 As String = NameOf(STRmsgBoxExit2)
End Module

''' <summary>Texts of the clip and erase wizards; each is a placeholder as ResourceLoader gives it, but the tolerance format.</summary>
Friend Module Localisation
    ''' <summary>The tolerance shown in the wizard is read back as a number, so this is a number format.</summary>
    Friend ReadOnly msLandXY As String = "#######0.00##########"
    ''' <summary>
    ''' msLandXY above is a literal format, not a lookup. It shows two to twelve decimals and at
    ''' least one integer digit: 3.5 shows as 3.50, 0.125 as 0.125, and a value with more than
    ''' twelve decimals is rounded to twelve. From this line on, every key is the field's own name.
    ''' </summary>
    Friend ReadOnly sError6112 As String = ResourceLoader.GetString(NameOf(sError6112))
    Friend ReadOnly sNorlaTros14213 As String = ResourceLoader.GetString(NameOf(sNorlaTros14213))
    Friend ReadOnly msVelriVan15285 As String = ResourceLoader.GetString(NameOf(msVelriVan15285))
    Friend ReadOnly msVelriVan14220 As String = ResourceLoader.GetString(NameOf(msVelriVan14220))
    Friend ReadOnly msVelriVan14981 As String = ResourceLoader.GetString(NameOf(msVelriVan14981))
    Friend ReadOnly msE4_2EraseByAttributes As String = ResourceLoader.GetString(NameOf(msE4_2EraseByAttributes))
    Friend ReadOnly msE4_2ClipLayer As String = ResourceLoader.GetString(NameOf(msE4_2ClipLayer))
    Friend ReadOnly msVelriVanConvertGPXFiles As String = ResourceLoader.GetString(NameOf(msVelriVanConvertGPXFiles))
    Friend ReadOnly msVelriVan4_4Cap As String = ResourceLoader.GetString(NameOf(msVelriVan4_4Cap))
    Friend ReadOnly msVelriVan4_2C As String = ResourceLoader.GetString(NameOf(msVelriVan4_2C))
    Friend ReadOnly msVelriVan4_2D As String = ResourceLoader.GetString(NameOf(msVelriVan4_2D))
    Friend ReadOnly msVelriVan4_4Help As String = ResourceLoader.GetString(NameOf(msVelriVan4_4Help))
    Friend ReadOnly sHTMEraseBy As String = ResourceLoader.GetString(NameOf(sHTMEraseBy))
    Friend ReadOnly sHTML4_4 As String = ResourceLoader.GetString(NameOf(sHTML4_4))
    Friend ReadOnly msError4956 As String = ResourceLoader.GetString(NameOf(msError4956))
    Friend ReadOnly sError4997 As String = ResourceLoader.GetString(NameOf(sError4997))
    Friend ReadOnly msERROR4987 As String = ResourceLoader.GetString(NameOf(msERROR4987))
    Friend ReadOnly msError4986 As String = ResourceLoader.GetString(NameOf(msError4986))
    Friend ReadOnly msVelriVan6926 As String = ResourceLoader.GetString(NameOf(msVelriVan6926))
    Friend ReadOnly msVelriVan14136 As String = ResourceLoader.GetString(NameOf(msVelriVan14136))
    Friend ReadOnly msVelriVan5759 As String = ResourceLoader.GetString(NameOf(msVelriVan5759))
    Friend ReadOnly msVelriVanC4_2Polygon As String = ResourceLoader.GetString(NameOf(msVelriVanC4_2Polygon))
    Friend ReadOnly msVelriVanDefault1098 As String = ResourceLoader.GetString(NameOf(msVelriVanDefault1098))
    Friend ReadOnly msETGeowizConvertGPXFiles As String = ResourceLoader.GetString(NameOf(msETGeowizConvertGPXFiles))
    Friend ReadOnly msVelriVan4_2 As String = ResourceLoader.GetString(NameOf(msVelriVan4_2))
    Friend ReadOnly msVelriVan10491 As String = ResourceLoader.GetString(NameOf(msVelriVan10491))
    Friend ReadOnly msVelriVanOpenLogFile As String = ResourceLoader.GetString(NameOf(msVelriVanOpenLogFile))
    Friend ReadOnly msVelriVan840 As String = ResourceLoader.GetString(NameOf(msVelriVan840))
    Friend ReadOnly msVelriVan11027 As String = ResourceLoader.GetString(NameOf(msVelriVan11027))
    Friend ReadOnly msVelriVan5473 As String = ResourceLoader.GetString(NameOf(msVelriVan5473))
    Friend ReadOnly sWarning9984 As String = ResourceLoader.GetString(NameOf(sWarning9984))
    ''' <summary>
    ''' Reads its own name, not 9171, so this text has no shared key with the polygon kind fields in
    ''' other modules.
    ''' </summary>
    Friend ReadOnly msGeoToolPolygonClass As String = ResourceLoader.GetString(NameOf(msGeoToolPolygonClass))
End Module

''' <summary>The language texts of the generalize wizard, read by key.</summary>
Friend Module modGlobals
    ''' <summary>
    ''' Another name for TextSources.rm. Reading it first brings TextSources into use, so rm already
    ''' holds its instance when this field copies it.
    ''' </summary>
    Friend ReadOnly m_Language As KeyedTexts = rm
End Module

''' <summary>
''' Geometry kinds as NativeMethods.GetClassType gives them (the point, polyline and polygon names
''' 16459, 9338 and 9171), and workspace kinds as FieldHelper.GetWorkspaceType gives them (62093 a
''' shapefile folder, 66182 a geodatabase).
''' </summary>
Friend Module KindTexts
    ''' <summary>
    ''' These numbered keys are the ones ETGlobals, GridTexts and ETGeoWizDBBase also read. The
    ''' numbers must stay in step across those modules for fields of the same kind to read the same
    ''' key.
    ''' </summary>
    Friend ReadOnly GEOMETRY_POINT As String = ResourceLoader.GetString(16459)
    Friend ReadOnly GEOMETRY_POLYLINE As String = ResourceLoader.GetString(9338)
    Friend ReadOnly GEOMETRY_POLYGON As String = ResourceLoader.GetString(9171)
    ''' <summary>
    ''' 62093 and 66182 are shared with ETGeoWizDBBase.ext_SHP and ext_GDB.
    ''' </summary>
    Friend ReadOnly pShapefileFolder As String = ResourceLoader.GetString(62093)
    Friend ReadOnly pGeodatabaseFile As String = ResourceLoader.GetString(66182)
    ''' <summary>
    ''' No numbered counterpart: pFeatureDataset reads its own name.
    ''' </summary>
    Friend ReadOnly pFeatureDataset As String = ResourceLoader.GetString(NameOf(pFeatureDataset))
End Module

''' <summary>Texts of the wizards; each is a placeholder as ResourceLoader gives it, but the two number formats.</summary>
Friend Module WizardTexts
    ''' <summary>The tolerances shown in the wizards are read back as numbers, so these are number formats.</summary>
    Friend ReadOnly SRC_FORMAT As String = "#######0.00"
    ''' <summary>
    ''' SRC_FORMAT above shows exactly two decimals: 12.3456 shows as 12.35, and 0.5 as 0.50. This
    ''' format shows exactly three: 2 shows as 2.000, and 1.23456 as 1.235. Both use the current
    ''' culture's decimal separator, so a value read back from its text must be parsed with the same
    ''' culture.
    ''' </summary>
    Friend ReadOnly sFmtDecimals As String = "0.000"
    ''' <summary>
    ''' If any GetString call in this module throws, the whole module fails to initialize. Every
    ''' later use of any field here then raises TypeInitializationException, not only the one whose
    ''' key failed.
    ''' </summary>
    Friend ReadOnly gnMsg0 As String = ResourceLoader.GetString(NameOf(gnMsg0))
    Friend ReadOnly gnMsg1 As String = ResourceLoader.GetString(NameOf(gnMsg1))
    Friend ReadOnly gnMsg3 As String = ResourceLoader.GetString(NameOf(gnMsg3))
    Friend ReadOnly gnMsg4 As String = ResourceLoader.GetString(NameOf(gnMsg4))
    Friend ReadOnly gnMsg5 As String = ResourceLoader.GetString(NameOf(gnMsg5))
    Friend ReadOnly gnMsg6 As String = ResourceLoader.GetString(NameOf(gnMsg6))
    Friend ReadOnly gnMsg7 As String = ResourceLoader.GetString(NameOf(gnMsg7))
    Friend ReadOnly gnMsg10 As String = ResourceLoader.GetString(NameOf(gnMsg10))
    Friend ReadOnly gnMsg11 As String = ResourceLoader.GetString(NameOf(gnMsg11))
    Friend ReadOnly gnMsg13 As String = ResourceLoader.GetString(NameOf(gnMsg13))
    Friend ReadOnly gnMsg14 As String = ResourceLoader.GetString(NameOf(gnMsg14))
    Friend ReadOnly gnMsg15 As String = ResourceLoader.GetString(NameOf(gnMsg15))
    Friend ReadOnly gnMsg22 As String = ResourceLoader.GetString(NameOf(gnMsg22))
    Friend ReadOnly gnmsgHelpTool As String = ResourceLoader.GetString(NameOf(gnmsgHelpTool))
    Friend ReadOnly wizardID As String = ResourceLoader.GetString(NameOf(wizardID))
    ''' <summary>
    ''' getFlayIdentifiersFromMap is a text field here, not a function, and it reads the key with
    ''' the same spelling.
    ''' </summary>
    Friend ReadOnly getFlayIdentifiersFromMap As String = ResourceLoader.GetString(NameOf(getFlayIdentifiersFromMap))
    Friend ReadOnly errLoadInputFC As String = ResourceLoader.GetString(NameOf(errLoadInputFC))
    Friend ReadOnly err_Head As String = ResourceLoader.GetString(NameOf(err_Head))
    Friend ReadOnly wz_Help_Istr1 As String = ResourceLoader.GetString(NameOf(wz_Help_Istr1))
    Friend ReadOnly err_NoInputFC As String = ResourceLoader.GetString(NameOf(err_NoInputFC))
    Friend ReadOnly err_TitleInput As String = ResourceLoader.GetString(NameOf(err_TitleInput))
    Friend ReadOnly wzSc_OPShapeDensOut As String = ResourceLoader.GetString(NameOf(wzSc_OPShapeDensOut))
    Friend ReadOnly err_FileExists_now1 As String = ResourceLoader.GetString(NameOf(err_FileExists_now1))
    Friend ReadOnly err_FileExists_now2 As String = ResourceLoader.GetString(NameOf(err_FileExists_now2))
    Friend ReadOnly wz_pdf_ints As String = ResourceLoader.GetString(NameOf(wz_pdf_ints))
    Friend ReadOnly cmsg0011 As String = ResourceLoader.GetString(NameOf(cmsg0011))
    Friend ReadOnly cmsg0014 As String = ResourceLoader.GetString(NameOf(cmsg0014))
    Friend ReadOnly cmsg0033 As String = ResourceLoader.GetString(NameOf(cmsg0033))
    Friend ReadOnly cmsg0037 As String = ResourceLoader.GetString(NameOf(cmsg0037))
    Friend ReadOnly cmsg0051 As String = ResourceLoader.GetString(NameOf(cmsg0051))
    Friend ReadOnly cmsg0088 As String = ResourceLoader.GetString(NameOf(cmsg0088))
    Friend ReadOnly cmsg0095 As String = ResourceLoader.GetString(NameOf(cmsg0095))
    Friend ReadOnly cmsg0106 As String = ResourceLoader.GetString(NameOf(cmsg0106))
    Friend ReadOnly cmsg0107 As String = ResourceLoader.GetString(NameOf(cmsg0107))
    Friend ReadOnly cmsg0114 As String = ResourceLoader.GetString(NameOf(cmsg0114))
    Friend ReadOnly cmsg0119 As String = ResourceLoader.GetString(NameOf(cmsg0119))
    Friend ReadOnly cwizzard As String = ResourceLoader.GetString(NameOf(cwizzard))
    Friend ReadOnly cz2 As String = ResourceLoader.GetString(NameOf(cz2))
    Friend ReadOnly ex03 As String = ResourceLoader.GetString(NameOf(ex03))
    Friend ReadOnly exCaption As String = ResourceLoader.GetString(NameOf(exCaption))
    Friend ReadOnly cnsMsgCloseWizard As String = ResourceLoader.GetString(NameOf(cnsMsgCloseWizard))
    Friend ReadOnly cnsMsgCloseWizardCaption As String = ResourceLoader.GetString(NameOf(cnsMsgCloseWizardCaption))
    Friend ReadOnly cnsMsgSuccsess As String = ResourceLoader.GetString(NameOf(cnsMsgSuccsess))
    Friend ReadOnly cnsMsgOnMap As String = ResourceLoader.GetString(NameOf(cnsMsgOnMap))
    Friend ReadOnly cnsMessageWindowTitle As String = ResourceLoader.GetString(NameOf(cnsMessageWindowTitle))
    Friend ReadOnly cnsMsgCalcAborted As String = ResourceLoader.GetString(NameOf(cnsMsgCalcAborted))
    Friend ReadOnly cnsMessageCalcAborted As String = ResourceLoader.GetString(NameOf(cnsMessageCalcAborted))
    ''' <summary>
    ''' The upper-case names from here down read their own names with case kept, exactly as written
    ''' in the declaration.
    ''' </summary>
    Friend ReadOnly GEO_FEATURE_LAYER As String = ResourceLoader.GetString(NameOf(GEO_FEATURE_LAYER))
    Friend ReadOnly cnsMsgNoLayerPart As String = ResourceLoader.GetString(NameOf(cnsMsgNoLayerPart))
    Friend ReadOnly sSPGeoWzdLayers As String = ResourceLoader.GetString(NameOf(sSPGeoWzdLayers))
    Friend ReadOnly sEdgeFeaturesHelp As String = ResourceLoader.GetString(NameOf(sEdgeFeaturesHelp))
    Friend ReadOnly sEdgeFeaturesHtmHelp As String = ResourceLoader.GetString(NameOf(sEdgeFeaturesHtmHelp))
    Friend ReadOnly sQuit As String = ResourceLoader.GetString(NameOf(sQuit))
    Friend ReadOnly sQuitWizard As String = ResourceLoader.GetString(NameOf(sQuitWizard))
    Friend ReadOnly sWizardResultFC1 As String = ResourceLoader.GetString(NameOf(sWizardResultFC1))
    Friend ReadOnly sWizardResultFC2 As String = ResourceLoader.GetString(NameOf(sWizardResultFC2))
    Friend ReadOnly sSpdcWizMsgTitle As String = ResourceLoader.GetString(NameOf(sSpdcWizMsgTitle))
    Friend ReadOnly sSpdcWizMsgEnd As String = ResourceLoader.GetString(NameOf(sSpdcWizMsgEnd))
    Friend ReadOnly sWizardFinished As String = ResourceLoader.GetString(NameOf(sWizardFinished))
    Friend ReadOnly sSpdcWizMsg2 As String = ResourceLoader.GetString(NameOf(sSpdcWizMsg2))
    Friend ReadOnly sWizardCancelled As String = ResourceLoader.GetString(NameOf(sWizardCancelled))
    Friend ReadOnly sWzdSavingPath As String = ResourceLoader.GetString(NameOf(sWzdSavingPath))
    Friend ReadOnly sGeoWzdMessages As String = ResourceLoader.GetString(NameOf(sGeoWzdMessages))
    Friend ReadOnly sNoLayer As String = ResourceLoader.GetString(NameOf(sNoLayer))
    Friend ReadOnly sEdgeFeaturesResult As String = ResourceLoader.GetString(NameOf(sEdgeFeaturesResult))
    Friend ReadOnly sNoExtent As String = ResourceLoader.GetString(NameOf(sNoExtent))
    Friend ReadOnly sEmptyExtent2 As String = ResourceLoader.GetString(NameOf(sEmptyExtent2))
    Friend ReadOnly layerFilter As String = ResourceLoader.GetString(NameOf(layerFilter))
    Friend ReadOnly erm1NoPolyLayers_t As String = ResourceLoader.GetString(NameOf(erm1NoPolyLayers_t))
    Friend ReadOnly ermNoPolyLayers As String = ResourceLoader.GetString(NameOf(ermNoPolyLayers))
    Friend ReadOnly ttlPolyToMaxCircle As String = ResourceLoader.GetString(NameOf(ttlPolyToMaxCircle))
    Friend ReadOnly hlpPolyToMaxCircle As String = ResourceLoader.GetString(NameOf(hlpPolyToMaxCircle))
    Friend ReadOnly erm15EndWizard_t As String = ResourceLoader.GetString(NameOf(erm15EndWizard_t))
    Friend ReadOnly ermEndWizard As String = ResourceLoader.GetString(NameOf(ermEndWizard))
    Friend ReadOnly erm2FolderNotExists As String = ResourceLoader.GetString(NameOf(erm2FolderNotExists))
    Friend ReadOnly ermFolderNotExists As String = ResourceLoader.GetString(NameOf(ermFolderNotExists))
    Friend ReadOnly defPointFCName As String = ResourceLoader.GetString(NameOf(defPointFCName))
    Friend ReadOnly erm4CentsClass As String = ResourceLoader.GetString(NameOf(erm4CentsClass))
    Friend ReadOnly erm5CreateClassError As String = ResourceLoader.GetString(NameOf(erm5CreateClassError))
    Friend ReadOnly erm10SelectLayer_t As String = ResourceLoader.GetString(NameOf(erm10SelectLayer_t))
    Friend ReadOnly erm13SelectLayer As String = ResourceLoader.GetString(NameOf(erm13SelectLayer))
    Friend ReadOnly erm20ResultShape As String = ResourceLoader.GetString(NameOf(erm20ResultShape))
    Friend ReadOnly ETfilterShpName As String = ResourceLoader.GetString(NameOf(ETfilterShpName))
    Friend ReadOnly stCostPts As String = ResourceLoader.GetString(NameOf(stCostPts))
    Friend ReadOnly stErrorConstant As String = ResourceLoader.GetString(NameOf(stErrorConstant))
    Friend ReadOnly stMsgCaptionError As String = ResourceLoader.GetString(NameOf(stMsgCaptionError))
    Friend ReadOnly stWizPage1 As String = ResourceLoader.GetString(NameOf(stWizPage1))
    Friend ReadOnly stShowHelp As String = ResourceLoader.GetString(NameOf(stShowHelp))
    Friend ReadOnly stDoYouWantToCancel As String = ResourceLoader.GetString(NameOf(stDoYouWantToCancel))
    Friend ReadOnly stStop As String = ResourceLoader.GetString(NameOf(stStop))
    Friend ReadOnly stDoesNotExist As String = ResourceLoader.GetString(NameOf(stDoesNotExist))
    Friend ReadOnly stIsNotaValidClassName As String = ResourceLoader.GetString(NameOf(stIsNotaValidClassName))
    Friend ReadOnly stMsgOK As String = ResourceLoader.GetString(NameOf(stMsgOK))
    Friend ReadOnly stMsgError As String = ResourceLoader.GetString(NameOf(stMsgError))
    Friend ReadOnly stMsgLayers As String = ResourceLoader.GetString(NameOf(stMsgLayers))
    Friend ReadOnly stMsgCaptionFillAField As String = ResourceLoader.GetString(NameOf(stMsgCaptionFillAField))
    Friend ReadOnly stWarning As String = ResourceLoader.GetString(NameOf(stWarning))
    Friend ReadOnly stFFClass As String = ResourceLoader.GetString(NameOf(stFFClass))
    Friend ReadOnly stRasters As String = ResourceLoader.GetString(NameOf(stRasters))
    Friend ReadOnly stPolgs As String = ResourceLoader.GetString(NameOf(stPolgs))
    Friend ReadOnly StringInsideThreeParens As String = ResourceLoader.GetString(NameOf(StringInsideThreeParens))
    Friend ReadOnly stPolygCntrd As String = ResourceLoader.GetString(NameOf(stPolygCntrd))
    Friend ReadOnly FILTER_POLYGON As String = ResourceLoader.GetString(NameOf(FILTER_POLYGON))
    Friend ReadOnly HELPFOLDER_ID As String = ResourceLoader.GetString(NameOf(HELPFOLDER_ID))
    Friend ReadOnly LOADING_FDB_MSG As String = ResourceLoader.GetString(NameOf(LOADING_FDB_MSG))
    Friend ReadOnly LOADING_FD_MSG As String = ResourceLoader.GetString(NameOf(LOADING_FD_MSG))
    Friend ReadOnly LOADING_FTR_MSG As String = ResourceLoader.GetString(NameOf(LOADING_FTR_MSG))
    Friend ReadOnly LOADING_PGDB_MSG As String = ResourceLoader.GetString(NameOf(LOADING_PGDB_MSG))
    Friend ReadOnly LOADING_FEATCLASS_MSG As String = ResourceLoader.GetString(NameOf(LOADING_FEATCLASS_MSG))
    Friend ReadOnly MSG_BOX_FINISH As String = ResourceLoader.GetString(NameOf(MSG_BOX_FINISH))
    Friend ReadOnly SUCCESS_MSG As String = ResourceLoader.GetString(NameOf(SUCCESS_MSG))
    Friend ReadOnly MSG_BOX_BLANK As String = ResourceLoader.GetString(NameOf(MSG_BOX_BLANK))
    Friend ReadOnly ERR_PROC_UNSUCCESS As String = ResourceLoader.GetString(NameOf(ERR_PROC_UNSUCCESS))
    Friend ReadOnly MSG_BOX_ERROR As String = ResourceLoader.GetString(NameOf(MSG_BOX_ERROR))
    Friend ReadOnly INPUT_SHP_ERR As String = ResourceLoader.GetString(NameOf(INPUT_SHP_ERR))
    Friend ReadOnly FILTER_FOLDER As String = ResourceLoader.GetString(NameOf(FILTER_FOLDER))
    Friend ReadOnly FEAT_LYR_ERRMSG As String = ResourceLoader.GetString(NameOf(FEAT_LYR_ERRMSG))
    Friend ReadOnly INF_MSG9 As String = ResourceLoader.GetString(NameOf(INF_MSG9))
    Friend ReadOnly CANCEL_MSG As String = ResourceLoader.GetString(NameOf(CANCEL_MSG))
    Friend ReadOnly CANCEL_CAPTION As String = ResourceLoader.GetString(NameOf(CANCEL_CAPTION))
    ''' <summary>
    ''' Last of the wizard texts. All of them, from gnMsg0 down, were filled in one pass when the
    ''' module was first used.
    ''' </summary>
    Friend ReadOnly ERR_CAPTION As String = ResourceLoader.GetString(NameOf(ERR_CAPTION))
End Module

''' <summary>
''' Grid shapes, sizes, origins and angle modes of the grid API methods; each is a placeholder as
''' ResourceLoader gives it, but the point, line and polygon shapes, which match
''' NativeMethods.GetFCGeometryType (16459, 9338, 9171).
''' </summary>
Friend Module GridTexts
    ''' <summary>
    ''' The point, line and polygon shapes read 16459, 9338 and 9171, the same numbers KindTexts
    ''' uses for the three kinds. The grid texts after these read their field names.
    ''' </summary>
    Friend ReadOnly g_ksShapeTypePoint As String = ResourceLoader.GetString(16459)
    Friend ReadOnly g_ksShapeTypeLine As String = ResourceLoader.GetString(9338)
    Friend ReadOnly g_ksShapeTypePolygon As String = ResourceLoader.GetString(9171)
    Friend ReadOnly g_ksShapeTypeSquare As String = ResourceLoader.GetString(NameOf(g_ksShapeTypeSquare))
    Friend ReadOnly g_ksillGridSpacing As String = ResourceLoader.GetString(NameOf(g_ksillGridSpacing))
    Friend ReadOnly g_ksillgridCellSize As String = ResourceLoader.GetString(NameOf(g_ksillgridCellSize))
    Friend ReadOnly g_ksillgridArea As String = ResourceLoader.GetString(NameOf(g_ksillgridArea))
    Friend ReadOnly g_kstillGridOriginLowerLeft As String = ResourceLoader.GetString(NameOf(g_kstillGridOriginLowerLeft))
    Friend ReadOnly g_kstillGridOriginUpperLEFT As String = ResourceLoader.GetString(NameOf(g_kstillGridOriginUpperLEFT))
    Friend ReadOnly g_ksillGridAngleExtAngle As String = ResourceLoader.GetString(NameOf(g_ksillGridAngleExtAngle))
    Friend ReadOnly g_ksillGridAngleLeftRight As String = ResourceLoader.GetString(NameOf(g_ksillGridAngleLeftRight))
    Friend ReadOnly g_ksillGridAngleUpDown As String = ResourceLoader.GetString(NameOf(g_ksillGridAngleUpDown))
    Friend ReadOnly g_ksillGridAngleArithmetic As String = ResourceLoader.GetString(NameOf(g_ksillGridAngleArithmetic))
End Module

''' <summary>Texts of the geoprocessing tools; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ToolTexts
    ''' <summary>
    ''' Every tool text reads its own field name. A field of this module that is never used still
    ''' costs one lookup when the module is first touched.
    ''' </summary>
    Friend ReadOnly c_sHeaderModuleCreation As String = ResourceLoader.GetString(NameOf(c_sHeaderModuleCreation))
    Friend ReadOnly c_sSydaTroHelpFile As String = ResourceLoader.GetString(NameOf(c_sSydaTroHelpFile))
    Friend ReadOnly c_sETCreateCenterlinesMetadata As String = ResourceLoader.GetString(NameOf(c_sETCreateCenterlinesMetadata))
    Friend ReadOnly c_sInputStreamFC As String = ResourceLoader.GetString(NameOf(c_sInputStreamFC))
    Friend ReadOnly c_sOutputCenterlinesFC As String = ResourceLoader.GetString(NameOf(c_sOutputCenterlinesFC))
    Friend ReadOnly c_sMaximumGapWidth As String = ResourceLoader.GetString(NameOf(c_sMaximumGapWidth))
    Friend ReadOnly c_sMaximumGapAngle As String = ResourceLoader.GetString(NameOf(c_sMaximumGapAngle))
    Friend ReadOnly c_sMaxAngleDirection As String = ResourceLoader.GetString(NameOf(c_sMaxAngleDirection))
    Friend ReadOnly c_sMaxAngleDirectionResultChoice1 As String = ResourceLoader.GetString(NameOf(c_sMaxAngleDirectionResultChoice1))
    Friend ReadOnly c_sMaxAngleDirectionResultChoice2 As String = ResourceLoader.GetString(NameOf(c_sMaxAngleDirectionResultChoice2))
    Friend ReadOnly c_sAddAngleDirectionLayers As String = ResourceLoader.GetString(NameOf(c_sAddAngleDirectionLayers))
    ''' <summary>
    ''' A lookup like the rest, not a literal quote character, so the text it holds is whatever that
    ''' key yields.
    ''' </summary>
    Friend ReadOnly c_sDBQUOTE As String = ResourceLoader.GetString(NameOf(c_sDBQUOTE))
    Friend ReadOnly c_sWALKTHROUGH As String = ResourceLoader.GetString(NameOf(c_sWALKTHROUGH))
    Friend ReadOnly c_sDRIVING_SPEEDS As String = ResourceLoader.GetString(NameOf(c_sDRIVING_SPEEDS))
    Friend ReadOnly c_sWALKING_SPEEDS As String = ResourceLoader.GetString(NameOf(c_sWALKING_SPEEDS))
    Friend ReadOnly c_sFCNeedsWalkFields As String = ResourceLoader.GetString(NameOf(c_sFCNeedsWalkFields))
    Friend ReadOnly c_sUnsupportedWorkspace As String = ResourceLoader.GetString(NameOf(c_sUnsupportedWorkspace))
    Friend ReadOnly c_sMaximumGapWidthError As String = ResourceLoader.GetString(NameOf(c_sMaximumGapWidthError))
    ''' <summary>
    ''' Also a lookup: the punctuation it stands for is not written in code here.
    ''' </summary>
    Friend ReadOnly c_sPeriod As String = ResourceLoader.GetString(NameOf(c_sPeriod))
    Friend ReadOnly c_sValidateError As String = ResourceLoader.GetString(NameOf(c_sValidateError))
    Friend ReadOnly c_sHasBeenOverwritten As String = ResourceLoader.GetString(NameOf(c_sHasBeenOverwritten))
    Friend ReadOnly c_sWasnotOverwritten As String = ResourceLoader.GetString(NameOf(c_sWasnotOverwritten))
    Friend ReadOnly c_sETCreateCenterlines As String = ResourceLoader.GetString(NameOf(c_sETCreateCenterlines))
    Friend ReadOnly c_sProgressStart As String = ResourceLoader.GetString(NameOf(c_sProgressStart))
    Friend ReadOnly c_sGPTool As String = ResourceLoader.GetString(NameOf(c_sGPTool))
    Friend ReadOnly c_sProgressFailed As String = ResourceLoader.GetString(NameOf(c_sProgressFailed))
    Friend ReadOnly c_sProgressHide As String = ResourceLoader.GetString(NameOf(c_sProgressHide))
    Friend ReadOnly c_sProgressFinished As String = ResourceLoader.GetString(NameOf(c_sProgressFinished))
    Friend ReadOnly c_sExecuteError As String = ResourceLoader.GetString(NameOf(c_sExecuteError))
    Friend ReadOnly p_SmoothBezierTool As String = ResourceLoader.GetString(NameOf(p_SmoothBezierTool))
    Friend ReadOnly mc_HelpFile As String = ResourceLoader.GetString(NameOf(mc_HelpFile))
    Friend ReadOnly meta_SmoothBezierTool As String = ResourceLoader.GetString(NameOf(meta_SmoothBezierTool))
    Friend ReadOnly mc_inFeature As String = ResourceLoader.GetString(NameOf(mc_inFeature))
    Friend ReadOnly mc_outFeaturesInt As String = ResourceLoader.GetString(NameOf(mc_outFeaturesInt))
    Friend ReadOnly mc_nLocations As String = ResourceLoader.GetString(NameOf(mc_nLocations))
    Friend ReadOnly mc_outputForm As String = ResourceLoader.GetString(NameOf(mc_outputForm))
    Friend ReadOnly mc_FeatureClass As String = ResourceLoader.GetString(NameOf(mc_FeatureClass))
    Friend ReadOnly mc_CoverageBase As String = ResourceLoader.GetString(NameOf(mc_CoverageBase))
    Friend ReadOnly mc_GPClipped As String = ResourceLoader.GetString(NameOf(mc_GPClipped))
    Friend ReadOnly mc_CoverageLabel As String = ResourceLoader.GetString(NameOf(mc_CoverageLabel))
    Friend ReadOnly mc_oid As String = ResourceLoader.GetString(NameOf(mc_oid))
    Friend ReadOnly mc_sorry As String = ResourceLoader.GetString(NameOf(mc_sorry))
    Friend ReadOnly mc_OverwriteData As String = ResourceLoader.GetString(NameOf(mc_OverwriteData))
    Friend ReadOnly fct_f_SmoothBezierTool As String = ResourceLoader.GetString(NameOf(fct_f_SmoothBezierTool))
    Friend ReadOnly AppNamespace As String = ResourceLoader.GetString(NameOf(AppNamespace))
    Friend ReadOnly mc_HelpTextTemporaryFiles As String = ResourceLoader.GetString(NameOf(mc_HelpTextTemporaryFiles))
    Friend ReadOnly mc_HelpTextToopen As String = ResourceLoader.GetString(NameOf(mc_HelpTextToopen))
    Friend ReadOnly mc_HelpTextDone As String = ResourceLoader.GetString(NameOf(mc_HelpTextDone))
    Friend ReadOnly gc_fldID As String = ResourceLoader.GetString(NameOf(gc_fldID))
    Friend ReadOnly gc_fldShape_Length As String = ResourceLoader.GetString(NameOf(gc_fldShape_Length))
    Friend ReadOnly sternG As String = ResourceLoader.GetString(NameOf(sternG))
    Friend ReadOnly NoName As String = ResourceLoader.GetString(NameOf(NoName))
    Friend ReadOnly m_sToolName As String = ResourceLoader.GetString(NameOf(m_sToolName))
    Friend ReadOnly msLayers As String = ResourceLoader.GetString(NameOf(msLayers))
    Friend ReadOnly c_sEtMeasureControl As String = ResourceLoader.GetString(NameOf(c_sEtMeasureControl))
End Module

''' <summary>Texts of the point intersection tool; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module mETBufferString
    ''' <summary>
    ''' Six lookups, all filled together on the first use of any field of mETBufferString.
    ''' </summary>
    Friend ReadOnly ParameterError As String = ResourceLoader.GetString(NameOf(ParameterError))
    Friend ReadOnly PointIntersectionFeatures As String = ResourceLoader.GetString(NameOf(PointIntersectionFeatures))
    Friend ReadOnly PointIntersectionName As String = ResourceLoader.GetString(NameOf(PointIntersectionName))
    Friend ReadOnly PointIntersectionOutFeatures As String = ResourceLoader.GetString(NameOf(PointIntersectionOutFeatures))
    Friend ReadOnly PointIntersectionOutFeaturesString As String = ResourceLoader.GetString(NameOf(PointIntersectionOutFeaturesString))
    Friend ReadOnly PointIntersectionPerimeters As String = ResourceLoader.GetString(NameOf(PointIntersectionPerimeters))
End Module
''' <summary>
''' A module with a single text. It is filled on its own first use, independently of mETBufferString
''' above.
''' </summary>
Friend Module ETBufferstrings
    Friend ReadOnly bnichtETneuerStandarddatensatz As String = ResourceLoader.GetString(NameOf(bnichtETneuerStandarddatensatz))
End Module
''' <summary>
''' Also a single-text module, filled on its own first use.
''' </summary>
Friend Module ETHelp
    Friend ReadOnly GeoETLSID As String = ResourceLoader.GetString(NameOf(GeoETLSID))
End Module
End Namespace

Namespace JalneVik.Resources
''' <summary>Texts of the random points tool; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module RandomPointsTexts
    ''' <summary>
    ''' The keys are the full field names, double underscore included, so the field below reads
    ''' "LORBEVANRandomPointsOnPolylines__1".
    ''' </summary>
    Friend ReadOnly CHM_function As String = ResourceLoader.GetString(NameOf(CHM_function))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__1 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__1))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__4 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__4))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__5 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__5))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__6 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__6))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__7 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__7))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__8 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__8))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__9 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__9))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__10 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__10))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__11 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__11))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__12 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__12))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__13 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__13))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__14 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__14))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__15 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__15))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__16 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__16))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__17 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__17))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__18 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__18))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__19 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__19))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__20 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__20))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__21 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__21))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__22 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__22))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__23 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__23))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__24 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__24))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__25 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__25))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__26 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__26))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__27 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__27))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__28 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__28))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__29 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__29))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__30 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__30))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__31 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__31))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__32 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__32))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__33 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__33))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__34 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__34))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__35 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__35))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__37 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__37))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__38 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__38))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__39 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__39))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__40 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__40))
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__41 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__41))
    ''' <summary>
    ''' Last random-points key. Like the others, it reads the whole field name with its prefix, so
    ''' renaming the prefix renames every key.
    ''' </summary>
    Friend ReadOnly LORBEVANRandomPointsOnPolylines__42 As String = ResourceLoader.GetString(NameOf(LORBEVANRandomPointsOnPolylines__42))
End Module
End Namespace

Namespace ET_SpecialTools1019
''' <summary>Texts of the polyline coordinates tool; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module PolylineCoordinatesTexts
    ''' <summary>
    ''' strEscapeString is a lookup too, so any escape sequence it stands for comes from the key's
    ''' text, not from code here.
    ''' </summary>
    Friend ReadOnly strEscapeString As String = ResourceLoader.GetString(NameOf(strEscapeString))
    Friend ReadOnly strPolyline As String = ResourceLoader.GetString(NameOf(strPolyline))
    Friend ReadOnly strX1 As String = ResourceLoader.GetString(NameOf(strX1))
    Friend ReadOnly strY1 As String = ResourceLoader.GetString(NameOf(strY1))
    Friend ReadOnly strX2 As String = ResourceLoader.GetString(NameOf(strX2))
    Friend ReadOnly strY2 As String = ResourceLoader.GetString(NameOf(strY2))
    Friend ReadOnly strXbis As String = ResourceLoader.GetString(NameOf(strXbis))
    Friend ReadOnly strYbis As String = ResourceLoader.GetString(NameOf(strYbis))
End Module
End Namespace

Namespace ETGWCommon
''' <summary>
''' Texts of the points to pie segments tool; each is a placeholder as ResourceLoader gives it, but the
''' workspace kinds, which match FieldHelper.GetWorkspaceType (62093 a shapefile folder, 66182 a geodatabase).
''' </summary>
Friend Module ETGeoWizDBBase
    ''' <summary>
    ''' Reads 62093, as KindTexts.pShapefileFolder does, and the next field reads 66182, as
    ''' pGeodatabaseFile does. The namespaces differ, but the lookups are the same.
    ''' </summary>
    Friend ReadOnly ext_SHP As String = ResourceLoader.GetString(62093)
    Friend ReadOnly ext_GDB As String = ResourceLoader.GetString(66182)
    ''' <summary>
    ''' ext_Person has no numbered counterpart and reads its own name.
    ''' </summary>
    Friend ReadOnly ext_Person As String = ResourceLoader.GetString(NameOf(ext_Person))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName))
    Friend ReadOnly LORBEVANPointsToPieSegments_HelpFilePath As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_HelpFilePath))
    Friend ReadOnly LORBEVANPointsToPieSegments_XMLFilePath As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_XMLFilePath))
    Friend ReadOnly LORBEVANPointsToPieSegments_Name As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_Name))
    Friend ReadOnly CmnFGDBDatasetFilterGxObjectFactory As String = ResourceLoader.GetString(NameOf(CmnFGDBDatasetFilterGxObjectFactory))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName_Points As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName_Points))
    Friend ReadOnly LORBEVANPointsToPieSegments_param_Points As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_param_Points))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName_OCircle As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName_OCircle))
    Friend ReadOnly LORBEVANPointsToPieSegments_param_OCircle As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_param_OCircle))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName_ZFC As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName_ZFC))
    Friend ReadOnly LORBEVANPointsToPieSegments_param_ZFC As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_param_ZFC))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName_AFC As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName_AFC))
    Friend ReadOnly LORBEVANPointsToPieSegments_param_AFC As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_param_AFC))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName_Radius As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName_Radius))
    Friend ReadOnly LORBEVANPointsToPieSegments_param_Radius As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_param_Radius))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName_pUnit As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName_pUnit))
    Friend ReadOnly LORBEVANPointsToPieSegments_param_pUnit As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_param_pUnit))
    ''' <summary>
    ''' Each unit value is a separate key, so adding a unit means adding a field with its own name.
    ''' </summary>
    Friend ReadOnly rsDomain_SourceUnits_Meters As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Meters))
    Friend ReadOnly rsDomain_SourceUnits_Feet As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Feet))
    Friend ReadOnly rsDomain_SourceUnits_Yards As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Yards))
    Friend ReadOnly rsDomain_SourceUnits_Miles As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Miles))
    Friend ReadOnly LORBEVANPointsToPieSegments_DisplayName_oUnit As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_DisplayName_oUnit))
    Friend ReadOnly LORBEVANPointsToPieSegments_param_oUnit As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_param_oUnit))
    Friend ReadOnly rsDomain_SourceUnits_Dec_Degrees As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Dec_Degrees))
    Friend ReadOnly rsDomain_SourceUnits_Radians As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Radians))
    Friend ReadOnly rsDomain_SourceUnits_Gradians As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Gradians))
    Friend ReadOnly rsDomain_SourceUnits_Grads_400 As String = ResourceLoader.GetString(NameOf(rsDomain_SourceUnits_Grads_400))
    Friend ReadOnly TOCLayerDelimiter As String = ResourceLoader.GetString(NameOf(TOCLayerDelimiter))
    Friend ReadOnly InvalidFilename As String = ResourceLoader.GetString(NameOf(InvalidFilename))
    Friend ReadOnly CreatingOutputFCInvalid As String = ResourceLoader.GetString(NameOf(CreatingOutputFCInvalid))
    Friend ReadOnly FN_CentralID As String = ResourceLoader.GetString(NameOf(FN_CentralID))
    Friend ReadOnly GPPointsToPieSegmentsValidate As String = ResourceLoader.GetString(NameOf(GPPointsToPieSegmentsValidate))
    Friend ReadOnly LORBEVANPointsToPieSegments_InvalidLicense As String = ResourceLoader.GetString(NameOf(LORBEVANPointsToPieSegments_InvalidLicense))
    Friend ReadOnly ExecuteDidNotFinish As String = ResourceLoader.GetString(NameOf(ExecuteDidNotFinish))
    Friend ReadOnly ProgDlg_Open As String = ResourceLoader.GetString(NameOf(ProgDlg_Open))
    Friend ReadOnly ReturnNothing As String = ResourceLoader.GetString(NameOf(ReturnNothing))
    Friend ReadOnly ProgDlg_Failed As String = ResourceLoader.GetString(NameOf(ProgDlg_Failed))
    Friend ReadOnly ProgDlg_Close As String = ResourceLoader.GetString(NameOf(ProgDlg_Close))
    Friend ReadOnly ProgDlg_Completed As String = ResourceLoader.GetString(NameOf(ProgDlg_Completed))
    ''' <summary>
    ''' Last field of ETGeoWizDBBase. Like the others, it is fixed from the module's first use
    ''' onward.
    ''' </summary>
    Friend ReadOnly GPPointsToPieSegmentsExecute As String = ResourceLoader.GetString(NameOf(GPPointsToPieSegmentsExecute))
End Module
End Namespace

Namespace ETClasses
''' <summary>The keyed texts the rotate tool reads.</summary>
Friend Module ResourceAccess
    ''' <summary>
    ''' A second KeyedTexts with no group, separate from TextSources.rm but reading the same keys as
    ''' it. The ResourceAccess module creates it on its own first use. GetResourceManager is a field
    ''' holding that instance, not a method.
    ''' </summary>
    Friend ReadOnly GetResourceManager As New App.KeyedTexts
End Module
End Namespace
