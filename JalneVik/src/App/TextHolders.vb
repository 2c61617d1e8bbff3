' Text holders the files read by name. No text is decoded or written out: each answers as
' ResourceLoader does, except the file extensions and path separator that files must match.
Imports App

Namespace JalneVik
''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module LORBEVANGlobals88
    ''' <summary>
    ''' Module fields are Shared, and all of them are filled in declaration order by the module's
    ''' type initializer. That initializer runs once, the first time any member is touched. So
    ''' reading one field performs every lookup down to the end of the module at that moment, and
    ''' later reads reuse the stored strings.
    ''' </summary>
    Friend ReadOnly et_ExportToGoogleEarth_Name As String = ResourceLoader.GetString(NameOf(et_ExportToGoogleEarth_Name))
    Friend ReadOnly et_ExportToGoogleEarth_HelpFileName As String = ResourceLoader.GetString(NameOf(et_ExportToGoogleEarth_HelpFileName))
    Friend ReadOnly et_ExportToGoogleEarth_XMLName As String = ResourceLoader.GetString(NameOf(et_ExportToGoogleEarth_XMLName))
    Friend ReadOnly et_ExportToGoogleEarth_Desc As String = ResourceLoader.GetString(NameOf(et_ExportToGoogleEarth_Desc))
    Friend ReadOnly GPTextSymbol_ClassID As String = ResourceLoader.GetString(NameOf(GPTextSymbol_ClassID))
    ''' <summary>
    ''' The key is the string NameOf gives at compile time: the field's own identifier, with its
    ''' case kept. So param_InputFeatures_N asks for exactly "param_InputFeatures_N". Renaming a
    ''' field renames its key, and the resource entry must be renamed with it.
    ''' </summary>
    Friend ReadOnly param_InputFeatures_PD As String = ResourceLoader.GetString(NameOf(param_InputFeatures_PD))
    Friend ReadOnly param_InputFeatures_N As String = ResourceLoader.GetString(NameOf(param_InputFeatures_N))
    Friend ReadOnly param_OutputFile_PD As String = ResourceLoader.GetString(NameOf(param_OutputFile_PD))
    Friend ReadOnly param_OutputFile_N As String = ResourceLoader.GetString(NameOf(param_OutputFile_N))
    Friend ReadOnly param_LayerName_PD As String = ResourceLoader.GetString(NameOf(param_LayerName_PD))
    Friend ReadOnly param_Desc_PD As String = ResourceLoader.GetString(NameOf(param_Desc_PD))
    Friend ReadOnly param_Desc_N As String = ResourceLoader.GetString(NameOf(param_Desc_N))
    Friend ReadOnly param_LayerTrans_PD As String = ResourceLoader.GetString(NameOf(param_LayerTrans_PD))
    Friend ReadOnly param_LayerTrans_N As String = ResourceLoader.GetString(NameOf(param_LayerTrans_N))
    Friend ReadOnly param_ZFrom_PD As String = ResourceLoader.GetString(NameOf(param_ZFrom_PD))
    Friend ReadOnly param_ZFrom_N As String = ResourceLoader.GetString(NameOf(param_ZFrom_N))
    ''' <summary>
    ''' These are ReadOnly fields, not Const, so their values exist only at run time. They can be
    ''' compared in If tests or Case clauses, but they cannot appear in attribute arguments or
    ''' anywhere else a constant expression is required.
    ''' </summary>
    Friend ReadOnly kAboveGroundC_CV As String = ResourceLoader.GetString(NameOf(kAboveGroundC_CV))
    Friend ReadOnly kRelativeC_CV As String = ResourceLoader.GetString(NameOf(kRelativeC_CV))
    Friend ReadOnly kAbsoluteC_CV As String = ResourceLoader.GetString(NameOf(kAbsoluteC_CV))
    Friend ReadOnly kGroundC_CV As String = ResourceLoader.GetString(NameOf(kGroundC_CV))
    Friend ReadOnly param_HeightField_PD As String = ResourceLoader.GetString(NameOf(param_HeightField_PD))
    Friend ReadOnly param_HeightField_N As String = ResourceLoader.GetString(NameOf(param_HeightField_N))
    Friend ReadOnly param_ZValue_PD As String = ResourceLoader.GetString(NameOf(param_ZValue_PD))
    Friend ReadOnly param_ZValue_N As String = ResourceLoader.GetString(NameOf(param_ZValue_N))
    Friend ReadOnly param_ZUnits_PD As String = ResourceLoader.GetString(NameOf(param_ZUnits_PD))
    Friend ReadOnly param_ZUnits_N As String = ResourceLoader.GetString(NameOf(param_ZUnits_N))
    ''' <summary>
    ''' Each text is fetched once and kept for the life of the process. If ResourceLoader would
    ''' later answer differently for the same key, these fields still hold the first answer.
    ''' </summary>
    Friend ReadOnly kFt_CV As String = ResourceLoader.GetString(NameOf(kFt_CV))
    Friend ReadOnly kMeters_CV As String = ResourceLoader.GetString(NameOf(kMeters_CV))
    Friend ReadOnly param_ZSettings_PD As String = ResourceLoader.GetString(NameOf(param_ZSettings_PD))
    Friend ReadOnly param_ZSettings_N As String = ResourceLoader.GetString(NameOf(param_ZSettings_N))
    Friend ReadOnly kAbsolute_CV As String = ResourceLoader.GetString(NameOf(kAbsolute_CV))
    Friend ReadOnly kRelativeToGround_CV As String = ResourceLoader.GetString(NameOf(kRelativeToGround_CV))
    Friend ReadOnly param_Extrude_PD As String = ResourceLoader.GetString(NameOf(param_Extrude_PD))
    Friend ReadOnly param_Extrude_N As String = ResourceLoader.GetString(NameOf(param_Extrude_N))
    Friend ReadOnly param_ExtrudeLineColor_PD As String = ResourceLoader.GetString(NameOf(param_ExtrudeLineColor_PD))
    Friend ReadOnly param_ExtrudeLineColor_N As String = ResourceLoader.GetString(NameOf(param_ExtrudeLineColor_N))
    ''' <summary>
    ''' If any lookup in this module throws, the type initializer fails and the runtime wraps the
    ''' error in a TypeInitializationException. After that, every touch of any field of this module
    ''' throws again, not only the field whose key failed.
    ''' </summary>
    Friend ReadOnly kWhite_CV As String = ResourceLoader.GetString(NameOf(kWhite_CV))
    Friend ReadOnly kGreen_CV As String = ResourceLoader.GetString(NameOf(kGreen_CV))
    Friend ReadOnly kBlue_CV As String = ResourceLoader.GetString(NameOf(kBlue_CV))
    Friend ReadOnly kRed_CV As String = ResourceLoader.GetString(NameOf(kRed_CV))
    Friend ReadOnly kCyan_CV As String = ResourceLoader.GetString(NameOf(kCyan_CV))
    Friend ReadOnly kMagenta_CV As String = ResourceLoader.GetString(NameOf(kMagenta_CV))
    Friend ReadOnly kYellow_CV As String = ResourceLoader.GetString(NameOf(kYellow_CV))
    Friend ReadOnly kGray_CV As String = ResourceLoader.GetString(NameOf(kGray_CV))
    Friend ReadOnly kBlack_CV As String = ResourceLoader.GetString(NameOf(kBlack_CV))
    Friend ReadOnly param_ExtrudePolyColor_PD As String = ResourceLoader.GetString(NameOf(param_ExtrudePolyColor_PD))
    Friend ReadOnly param_ExtrudePolyColor_N As String = ResourceLoader.GetString(NameOf(param_ExtrudePolyColor_N))
    Friend ReadOnly param_ExtrusionMultiplier_PD As String = ResourceLoader.GetString(NameOf(param_ExtrusionMultiplier_PD))
    Friend ReadOnly param_ExtrusionMultiplier_N As String = ResourceLoader.GetString(NameOf(param_ExtrusionMultiplier_N))
    Friend ReadOnly param_Label_PD As String = ResourceLoader.GetString(NameOf(param_Label_PD))
    Friend ReadOnly param_Label_N As String = ResourceLoader.GetString(NameOf(param_Label_N))
    Friend ReadOnly param_LabelSymbol_PD As String = ResourceLoader.GetString(NameOf(param_LabelSymbol_PD))
    Friend ReadOnly param_LabelSymbol_N As String = ResourceLoader.GetString(NameOf(param_LabelSymbol_N))
    ''' <summary>
    ''' The digit is part of the identifier, and so part of the key. kBlack2_CV, kRed2_CV and
    ''' kWhite2_CV therefore ask for different entries than kBlack_CV, kRed_CV and kWhite_CV, and
    ''' each of them needs its own resource entry.
    ''' </summary>
    Friend ReadOnly kBlack2_CV As String = ResourceLoader.GetString(NameOf(kBlack2_CV))
    Friend ReadOnly kDarkBlue_CV As String = ResourceLoader.GetString(NameOf(kDarkBlue_CV))
    Friend ReadOnly kDarkGreen_CV As String = ResourceLoader.GetString(NameOf(kDarkGreen_CV))
    Friend ReadOnly kDarkGray_CV As String = ResourceLoader.GetString(NameOf(kDarkGray_CV))
    Friend ReadOnly kLightGreen_CV As String = ResourceLoader.GetString(NameOf(kLightGreen_CV))
    Friend ReadOnly kLightGray_CV As String = ResourceLoader.GetString(NameOf(kLightGray_CV))
    Friend ReadOnly kOrange_CV As String = ResourceLoader.GetString(NameOf(kOrange_CV))
    Friend ReadOnly kRed2_CV As String = ResourceLoader.GetString(NameOf(kRed2_CV))
    Friend ReadOnly kWhite2_CV As String = ResourceLoader.GetString(NameOf(kWhite2_CV))
    Friend ReadOnly kLabelSymbol10_CV As String = ResourceLoader.GetString(NameOf(kLabelSymbol10_CV))
    Friend ReadOnly kPolygon_CV As String = ResourceLoader.GetString(NameOf(kPolygon_CV))
    Friend ReadOnly kLabelSymbol12_CV As String = ResourceLoader.GetString(NameOf(kLabelSymbol12_CV))
    Friend ReadOnly param_LabelScaleMultiplier_PD As String = ResourceLoader.GetString(NameOf(param_LabelScaleMultiplier_PD))
    Friend ReadOnly param_LabelScaleMultiplier_N As String = ResourceLoader.GetString(NameOf(param_LabelScaleMultiplier_N))
    Friend ReadOnly param_Smoothing_PD As String = ResourceLoader.GetString(NameOf(param_Smoothing_PD))
    Friend ReadOnly param_Smoothing_N As String = ResourceLoader.GetString(NameOf(param_Smoothing_N))
    Friend ReadOnly kQt As String = ResourceLoader.GetString(NameOf(kQt))
    Friend ReadOnly kParamFolder As String = ResourceLoader.GetString(NameOf(kParamFolder))
    Friend ReadOnly kParamReadOnly As String = ResourceLoader.GetString(NameOf(kParamReadOnly))
    Friend ReadOnly kParamMissing As String = ResourceLoader.GetString(NameOf(kParamMissing))
    ''' <summary>
    ''' A literal, not a lookup, so it does not depend on ResourceLoader. It carries the leading
    ''' dot, which matches the form Path.GetExtension returns. It is upper case, so matching it
    ''' against a lower-case extension needs a comparison that ignores case.
    ''' </summary>
    Friend ReadOnly extKML As String = ".KML"
    Friend ReadOnly kStringExtensionError As String = ResourceLoader.GetString(NameOf(kStringExtensionError))
    Friend ReadOnly kFileExistsWarning As String = ResourceLoader.GetString(NameOf(kFileExistsWarning))
    Friend ReadOnly kLayerNoFields As String = ResourceLoader.GetString(NameOf(kLayerNoFields))
    Friend ReadOnly kHeightAbsFieldError As String = ResourceLoader.GetString(NameOf(kHeightAbsFieldError))
    Friend ReadOnly et_Validate_ErrorText As String = ResourceLoader.GetString(NameOf(et_Validate_ErrorText))
    Friend ReadOnly kParamExists As String = ResourceLoader.GetString(NameOf(kParamExists))
    Friend ReadOnly kParamExistsError As String = ResourceLoader.GetString(NameOf(kParamExistsError))
    Friend ReadOnly kPolyline_CV As String = ResourceLoader.GetString(NameOf(kPolyline_CV))
    Friend ReadOnly kMultiPoint_CV As String = ResourceLoader.GetString(NameOf(kMultiPoint_CV))
    Friend ReadOnly kPoint_CV As String = ResourceLoader.GetString(NameOf(kPoint_CV))
    Friend ReadOnly kNone_CV As String = ResourceLoader.GetString(NameOf(kNone_CV))
    Friend ReadOnly kTransform_CV As String = ResourceLoader.GetString(NameOf(kTransform_CV))
    Friend ReadOnly kProject_CV As String = ResourceLoader.GetString(NameOf(kProject_CV))
    Friend ReadOnly kDefault_CV As String = ResourceLoader.GetString(NameOf(kDefault_CV))
    Friend ReadOnly kComma1 As String = ResourceLoader.GetString(NameOf(kComma1))
    Friend ReadOnly kStringDebug As String = ResourceLoader.GetString(NameOf(kStringDebug))
    Friend ReadOnly kStringError As String = ResourceLoader.GetString(NameOf(kStringError))
    Friend ReadOnly kExcept As String = ResourceLoader.GetString(NameOf(kExcept))
    ''' <summary>
    ''' Holds "KMZ" without a dot, while ET.Catalog.extKMZ holds ".KMZ" under the same identifier.
    ''' An unqualified extKMZ resolves by the namespace the calling code sits in. Code that imports
    ''' both JalneVik and ET has to qualify the name to choose one.
    ''' </summary>
    Friend ReadOnly extKMZ As String = "KMZ"
    Friend ReadOnly kCreatingGE As String = ResourceLoader.GetString(NameOf(kCreatingGE))
    Friend ReadOnly kKML As String = ResourceLoader.GetString(NameOf(kKML))
    Friend ReadOnly kXmlns As String = ResourceLoader.GetString(NameOf(kXmlns))
    Friend ReadOnly kKmlUrlWns As String = ResourceLoader.GetString(NameOf(kKmlUrlWns))
    Friend ReadOnly kDocument As String = ResourceLoader.GetString(NameOf(kDocument))
    Friend ReadOnly kName1 As String = ResourceLoader.GetString(NameOf(kName1))
    Friend ReadOnly kDocumentName As String = ResourceLoader.GetString(NameOf(kDocumentName))
    Friend ReadOnly kOpen As String = ResourceLoader.GetString(NameOf(kOpen))
    Friend ReadOnly kExtrudeTrue As String = ResourceLoader.GetString(NameOf(kExtrudeTrue))
    Friend ReadOnly kDescription As String = ResourceLoader.GetString(NameOf(kDescription))
    Friend ReadOnly kCreatedByNorlaTros As String = ResourceLoader.GetString(NameOf(kCreatedByNorlaTros))
    Friend ReadOnly k0 As String = ResourceLoader.GetString(NameOf(k0))
    Friend ReadOnly kAbsolute As String = ResourceLoader.GetString(NameOf(kAbsolute))
    Friend ReadOnly kRelativeToGround As String = ResourceLoader.GetString(NameOf(kRelativeToGround))
    Friend ReadOnly kRelativeToSeaFloor As String = ResourceLoader.GetString(NameOf(kRelativeToSeaFloor))
    Friend ReadOnly kpmT As String = ResourceLoader.GetString(NameOf(kpmT))
    Friend ReadOnly kOf As String = ResourceLoader.GetString(NameOf(kOf))
    ''' <summary>
    ''' This is the last initializer of the module. Its lookup is therefore the last one performed
    ''' on first touch, after the two literal extensions above have already been stored.
    ''' </summary>
    Friend ReadOnly kFeaturesProcessed As String = ResourceLoader.GetString(NameOf(kFeaturesProcessed))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ET_RES
    ''' <summary>
    ''' A separate module with its own type initializer. Touching any field here performs these
    ''' lookups only, and none of those in LORBEVANGlobals88, so a failing key in one module does
    ''' not stop the other from loading.
    ''' </summary>
    Friend ReadOnly strLabelDeviationOutputFC As String = ResourceLoader.GetString(NameOf(strLabelDeviationOutputFC))
    Friend ReadOnly strReferenceDatasetDisplayName As String = ResourceLoader.GetString(NameOf(strReferenceDatasetDisplayName))
    Friend ReadOnly strOptionSquare As String = ResourceLoader.GetString(NameOf(strOptionSquare))
    Friend ReadOnly strOptionHexagon As String = ResourceLoader.GetString(NameOf(strOptionHexagon))
    Friend ReadOnly strOptionDiamond As String = ResourceLoader.GetString(NameOf(strOptionDiamond))
    Friend ReadOnly strInputOrientationTip1 As String = ResourceLoader.GetString(NameOf(strInputOrientationTip1))
    Friend ReadOnly strInputOrientationTip2 As String = ResourceLoader.GetString(NameOf(strInputOrientationTip2))
    Friend ReadOnly strInputOrientationTip3 As String = ResourceLoader.GetString(NameOf(strInputOrientationTip3))
    Friend ReadOnly strOptionDecimalDegrees As String = ResourceLoader.GetString(NameOf(strOptionDecimalDegrees))
    Friend ReadOnly strReadingUnitDisplayName As String = ResourceLoader.GetString(NameOf(strReadingUnitDisplayName))
    Friend ReadOnly strFieldNameCOOR_X As String = ResourceLoader.GetString(NameOf(strFieldNameCOOR_X))
    Friend ReadOnly strFieldNameID As String = ResourceLoader.GetString(NameOf(strFieldNameID))
    Friend ReadOnly strFieldNameArea As String = ResourceLoader.GetString(NameOf(strFieldNameArea))
    Friend ReadOnly strInputOverwrite As String = ResourceLoader.GetString(NameOf(strInputOverwrite))
    Friend ReadOnly strInputExists As String = ResourceLoader.GetString(NameOf(strInputExists))
    Friend ReadOnly strInputsizeError As String = ResourceLoader.GetString(NameOf(strInputsizeError))
    Friend ReadOnly strOptionMapUnits As String = ResourceLoader.GetString(NameOf(strOptionMapUnits))
    Friend ReadOnly strInputFailed As String = ResourceLoader.GetString(NameOf(strInputFailed))
    Friend ReadOnly strJobFail As String = ResourceLoader.GetString(NameOf(strJobFail))
    Friend ReadOnly strJobSuccess As String = ResourceLoader.GetString(NameOf(strJobSuccess))
    Friend ReadOnly strJobName As String = ResourceLoader.GetString(NameOf(strJobName))
    ''' <summary>
    ''' The last lookup of this module. As with every field here, the key is the identifier spelled
    ''' exactly as written.
    ''' </summary>
    Friend ReadOnly strFunctionErrors1tip As String = ResourceLoader.GetString(NameOf(strFunctionErrors1tip))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module NameConste
    ''' <summary>
    ''' Every key in this module is the identifier exactly as spelled, underscores included, so
    ''' Path_Connection_Does_Not_Exists asks for "Path_Connection_Does_Not_Exists".
    ''' </summary>
    Friend ReadOnly Geoprocessing_Help_File As String = ResourceLoader.GetString(NameOf(Geoprocessing_Help_File))
    Friend ReadOnly SGBR_Begin As String = ResourceLoader.GetString(NameOf(SGBR_Begin))
    Friend ReadOnly Path_Connection_Does_Not_Exists As String = ResourceLoader.GetString(NameOf(Path_Connection_Does_Not_Exists))
    Friend ReadOnly Directory_ReadOnly As String = ResourceLoader.GetString(NameOf(Directory_ReadOnly))
    Friend ReadOnly Directory_Not_Created As String = ResourceLoader.GetString(NameOf(Directory_Not_Created))
    Friend ReadOnly ESRI_Shapefile As String = ResourceLoader.GetString(NameOf(ESRI_Shapefile))
    Friend ReadOnly File_GDB_Feature_Class As String = ResourceLoader.GetString(NameOf(File_GDB_Feature_Class))
    Friend ReadOnly PersonnalGDB_Feature_Class As String = ResourceLoader.GetString(NameOf(PersonnalGDB_Feature_Class))
    Friend ReadOnly FC_Already_Existing_in_GDB As String = ResourceLoader.GetString(NameOf(FC_Already_Existing_in_GDB))
    Friend ReadOnly Geoprocessing_FClass_Type_Not_Compatible As String = ResourceLoader.GetString(NameOf(Geoprocessing_FClass_Type_Not_Compatible))
    Friend ReadOnly ObjectId As String = ResourceLoader.GetString(NameOf(ObjectId))
    Friend ReadOnly Geoprocessing_Error_Validating_Elements As String = ResourceLoader.GetString(NameOf(Geoprocessing_Error_Validating_Elements))
    Friend ReadOnly Geoprocessing_Validating_Process_Exiting As String = ResourceLoader.GetString(NameOf(Geoprocessing_Validating_Process_Exiting))
    Friend ReadOnly Existing_Deleted As String = ResourceLoader.GetString(NameOf(Existing_Deleted))
    Friend ReadOnly Geoprocessing_Already_Exists As String = ResourceLoader.GetString(NameOf(Geoprocessing_Already_Exists))
    Friend ReadOnly GP_InvalidInput As String = ResourceLoader.GetString(NameOf(GP_InvalidInput))
    Friend ReadOnly Geoprocessing_Tool_Template As String = ResourceLoader.GetString(NameOf(Geoprocessing_Tool_Template))
    Friend ReadOnly Geoprocessing_Write_Access_Prop As String = ResourceLoader.GetString(NameOf(Geoprocessing_Write_Access_Prop))
    Friend ReadOnly Geoprocessing_Delete_Fields As String = ResourceLoader.GetString(NameOf(Geoprocessing_Delete_Fields))
    Friend ReadOnly Geoprocessing_Process As String = ResourceLoader.GetString(NameOf(Geoprocessing_Process))
    Friend ReadOnly Geoprocessing_Error_In As String = ResourceLoader.GetString(NameOf(Geoprocessing_Error_In))
    ''' <summary>
    ''' NameOf keeps case, so this key is the upper-case "FAILED", and the key on SUCCEEDED below is
    ''' upper case as well.
    ''' </summary>
    Friend ReadOnly FAILED As String = ResourceLoader.GetString(NameOf(FAILED))
    Friend ReadOnly Geoprocessing_Create_Delete_Fields As String = ResourceLoader.GetString(NameOf(Geoprocessing_Create_Delete_Fields))
    Friend ReadOnly SUCCEEDED As String = ResourceLoader.GetString(NameOf(SUCCEEDED))
    ''' <summary>
    ''' The longest identifier in this module is also its last initializer. Any spelling change to
    ''' it has to be made in the resource entry too, or the lookup asks for a different key.
    ''' </summary>
    Friend ReadOnly Geoprocessing_Error_Executing_Delete_Operation As String = ResourceLoader.GetString(NameOf(Geoprocessing_Error_Executing_Delete_Operation))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module LocalizeStrings
    ''' <summary>
    ''' Each _DisplayName field and its matching _Name field are two separate keys. Changing one
    ''' resource entry has no effect on the other.
    ''' </summary>
    Friend ReadOnly LORBEVANMoveShapes_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_DisplayName))
    Friend ReadOnly LORBEVANMoveShapes_Name As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_Name))
    Friend ReadOnly LORBEVANMoveShapes_inputFeaturesParameter_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputFeaturesParameter_DisplayName))
    Friend ReadOnly LORBEVANMoveShapes_inputFeaturesParameter_Name As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputFeaturesParameter_Name))
    Friend ReadOnly LORBEVANMoveShapes_outputFeaturesParameter_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_outputFeaturesParameter_DisplayName))
    Friend ReadOnly LORBEVANMoveShapes_outputFeaturesParameter_Name As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_outputFeaturesParameter_Name))
    Friend ReadOnly LORBEVANBuffer_ETdifX_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANBuffer_ETdifX_DisplayName))
    Friend ReadOnly LORBEVANBuffer_ETdifX_Name As String = ResourceLoader.GetString(NameOf(LORBEVANBuffer_ETdifX_Name))
    Friend ReadOnly LORBEVANBuffer_ETdifY_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANBuffer_ETdifY_DisplayName))
    Friend ReadOnly LORBEVANBuffer_ETdifY_Name As String = ResourceLoader.GetString(NameOf(LORBEVANBuffer_ETdifY_Name))
    Friend ReadOnly LORBEVANBuffer_ETdifZ_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANBuffer_ETdifZ_DisplayName))
    Friend ReadOnly LORBEVANBuffer_ETdifZ_Name As String = ResourceLoader.GetString(NameOf(LORBEVANBuffer_ETdifZ_Name))
    Friend ReadOnly LORBEVANMoveShapes_inputMoveLayerParameter_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputMoveLayerParameter_DisplayName))
    Friend ReadOnly LORBEVANMoveShapes_inputMoveLayerParameter_Name As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputMoveLayerParameter_Name))
    Friend ReadOnly LORBEVANMoveShapes_inputXoffset_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputXoffset_DisplayName))
    Friend ReadOnly LORBEVANMoveShapes_inputXoffset_Name As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputXoffset_Name))
    Friend ReadOnly LORBEVANMoveShapes_inputYoffset_DisplayName As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputYoffset_DisplayName))
    Friend ReadOnly LORBEVANMoveShapes_inputYoffset_Name As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_inputYoffset_Name))
    Friend ReadOnly EDITCRAETEDOMAINERRORMSG As String = ResourceLoader.GetString(NameOf(EDITCRAETEDOMAINERRORMSG))
    Friend ReadOnly LORBEVANMoveShapes_Msg2 As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_Msg2))
    Friend ReadOnly LORBEVANMoveShapes_Msg3 As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_Msg3))
    Friend ReadOnly LORBEVANMoveShapes_Msg4 As String = ResourceLoader.GetString(NameOf(LORBEVANMoveShapes_Msg4))
    Friend ReadOnly MSG_2 As String = ResourceLoader.GetString(NameOf(MSG_2))
    Friend ReadOnly MSG_5 As String = ResourceLoader.GetString(NameOf(MSG_5))
    ''' <summary>
    ''' The last lookup of LocalizeStrings. It runs during the same one-time initialization as every
    ''' other field of this module.
    ''' </summary>
    Friend ReadOnly LORBEVANBuffer_Msg3 As String = ResourceLoader.GetString(NameOf(LORBEVANBuffer_Msg3))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ETWorkbenchGlobals
    ''' <summary>
    ''' Only three lookups, all made together the first time any of these fields is read.
    ''' </summary>
    Friend ReadOnly sGTProcessStart As String = ResourceLoader.GetString(NameOf(sGTProcessStart))
    Friend ReadOnly sGTProcessCouldNotComplete As String = ResourceLoader.GetString(NameOf(sGTProcessCouldNotComplete))
    Friend ReadOnly sGTProcessComplete As String = ResourceLoader.GetString(NameOf(sGTProcessComplete))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module DeclarationsIn
    ''' <summary>
    ''' The digits and underscores are part of the identifiers. This field therefore asks for
    ''' "wsList130_193" letter for letter; the numbers are not arguments or indexes.
    ''' </summary>
    Friend ReadOnly wsList130_193 As String = ResourceLoader.GetString(NameOf(wsList130_193))
    Friend ReadOnly NoTinList128847 As String = ResourceLoader.GetString(NameOf(NoTinList128847))
    Friend ReadOnly titleList As String = ResourceLoader.GetString(NameOf(titleList))
    Friend ReadOnly Back8001 As String = ResourceLoader.GetString(NameOf(Back8001))
    Friend ReadOnly pSharedHTMLName As String = ResourceLoader.GetString(NameOf(pSharedHTMLName))
    Friend ReadOnly AskClose92335 As String = ResourceLoader.GetString(NameOf(AskClose92335))
    Friend ReadOnly titleAskClose As String = ResourceLoader.GetString(NameOf(titleAskClose))
    Friend ReadOnly NOFC92374 As String = ResourceLoader.GetString(NameOf(NOFC92374))
    Friend ReadOnly DirTypePara_219822 As String = ResourceLoader.GetString(NameOf(DirTypePara_219822))
    Friend ReadOnly DirTypeSemiPara_219826 As String = ResourceLoader.GetString(NameOf(DirTypeSemiPara_219826))
    Friend ReadOnly DirTypeSemiAntiPara_219820 As String = ResourceLoader.GetString(NameOf(DirTypeSemiAntiPara_219820))
    Friend ReadOnly DirTypeAntiPara_219812 As String = ResourceLoader.GetString(NameOf(DirTypeAntiPara_219812))
    Friend ReadOnly UnitsDeg_219769 As String = ResourceLoader.GetString(NameOf(UnitsDeg_219769))
    Friend ReadOnly UnitsDec_219753 As String = ResourceLoader.GetString(NameOf(UnitsDec_219753))
    Friend ReadOnly UnitsMin_219774 As String = ResourceLoader.GetString(NameOf(UnitsMin_219774))
    Friend ReadOnly UnitsGra_219798 As String = ResourceLoader.GetString(NameOf(UnitsGra_219798))
    Friend ReadOnly ProgSpatialAnalysis_128474 As String = ResourceLoader.GetString(NameOf(ProgSpatialAnalysis_128474))
    Friend ReadOnly InvAdded128583 As String = ResourceLoader.GetString(NameOf(InvAdded128583))
    Friend ReadOnly OperationComplete131286 As String = ResourceLoader.GetString(NameOf(OperationComplete131286))
    ''' <summary>
    ''' An ordinary identifier that merely begins with the word Nothing. The field holds the text
    ''' looked up under "Nothing_183226", not the Nothing value.
    ''' </summary>
    Friend ReadOnly Nothing_183226 As String = ResourceLoader.GetString(NameOf(Nothing_183226))
    Friend ReadOnly InvNotAdded128585 As String = ResourceLoader.GetString(NameOf(InvNotAdded128585))
    Friend ReadOnly SelectPoint205132 As String = ResourceLoader.GetString(NameOf(SelectPoint205132))
    Friend ReadOnly titleSelect As String = ResourceLoader.GetString(NameOf(titleSelect))
    ''' <summary>
    ''' The last initializer of DeclarationsIn. Its lookup runs after all the others in this module
    ''' on first touch.
    ''' </summary>
    Friend ReadOnly ResultFC203867 As String = ResourceLoader.GetString(NameOf(ResultFC203867))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module LangRes119
    ''' <summary>
    ''' LangRes119 has its own one-time initialization. The seventeen lookups below all happen
    ''' together when any of its fields is first read.
    ''' </summary>
    Friend ReadOnly LayRouteMissing As String = ResourceLoader.GetString(NameOf(LayRouteMissing))
    Friend ReadOnly title_ExportNodes As String = ResourceLoader.GetString(NameOf(title_ExportNodes))
    Friend ReadOnly PageSummary As String = ResourceLoader.GetString(NameOf(PageSummary))
    ''' <summary>
    ''' The key "HelpFileName" is also used by JalneVik.Resources.StringsRes.HelpFileName, so both
    ''' fields look up the same entry. An unqualified HelpFileName resolves to this one in namespace
    ''' JalneVik and to the other inside JalneVik.Resources.
    ''' </summary>
    Friend ReadOnly HelpFileName As String = ResourceLoader.GetString(NameOf(HelpFileName))
    Friend ReadOnly MsgDlgCancel As String = ResourceLoader.GetString(NameOf(MsgDlgCancel))
    Friend ReadOnly MsgDlgCancelTitle As String = ResourceLoader.GetString(NameOf(MsgDlgCancelTitle))
    Friend ReadOnly OutputFCOpen As String = ResourceLoader.GetString(NameOf(OutputFCOpen))
    Friend ReadOnly OutputFCOpen2 As String = ResourceLoader.GetString(NameOf(OutputFCOpen2))
    Friend ReadOnly Start As String = ResourceLoader.GetString(NameOf(Start))
    Friend ReadOnly Aborted As String = ResourceLoader.GetString(NameOf(Aborted))
    Friend ReadOnly Done As String = ResourceLoader.GetString(NameOf(Done))
    Friend ReadOnly OK As String = ResourceLoader.GetString(NameOf(OK))
    Friend ReadOnly NoOutput As String = ResourceLoader.GetString(NameOf(NoOutput))
    Friend ReadOnly MsgSelectLayerClass As String = ResourceLoader.GetString(NameOf(MsgSelectLayerClass))
    Friend ReadOnly t3 As String = ResourceLoader.GetString(NameOf(t3))
    Friend ReadOnly LegExportNodes As String = ResourceLoader.GetString(NameOf(LegExportNodes))
    ''' <summary>
    ''' The last lookup of LangRes119, performed during the same initialization as the fields above.
    ''' </summary>
    Friend ReadOnly PageErrorTolerance As String = ResourceLoader.GetString(NameOf(PageErrorTolerance))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module GPFunctionNames
    ''' <summary>
    ''' A module with a single field. Its initializer performs just this one lookup.
    ''' </summary>
    Friend ReadOnly DisperseFeatureClass As String = ResourceLoader.GetString(NameOf(DisperseFeatureClass))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module Constants
    ''' <summary>
    ''' Despite the module's name, these are ReadOnly run-time fields filled by lookup, not Const
    ''' values. All five lookups happen together on first use.
    ''' </summary>
    Friend ReadOnly const_DispersePoints_CLS As String = ResourceLoader.GetString(NameOf(const_DispersePoints_CLS))
    Friend ReadOnly const_par_inpointfc_par As String = ResourceLoader.GetString(NameOf(const_par_inpointfc_par))
    Friend ReadOnly const_par_outpointfc_par As String = ResourceLoader.GetString(NameOf(const_par_outpointfc_par))
    Friend ReadOnly const_par_mindist_par As String = ResourceLoader.GetString(NameOf(const_par_mindist_par))
    ''' <summary>
    ''' The last of the five keys. Like the others, it is the identifier spelled exactly,
    ''' underscores and case included.
    ''' </summary>
    Friend ReadOnly const_par_distmethod_par As String = ResourceLoader.GetString(NameOf(const_par_distmethod_par))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module GeneralStrLng
    ''' <summary>
    ''' These two fields are looked up once, during the module's initialization. GWModuleText below
    ''' is not a field and runs no lookup at that time.
    ''' </summary>
    Friend ReadOnly ETGeoWizards As String = ResourceLoader.GetString(NameOf(ETGeoWizards))
    Friend ReadOnly SaveFeatures As String = ResourceLoader.GetString(NameOf(SaveFeatures))
    ''' <summary>
    ''' Builds a key from a fixed prefix and a number, and looks it up on every call with nothing
    ''' cached. For example, n = 12 gives the key "GWModuleText12". No range check is made, so any
    ''' Integer becomes part of a key, including zero and negatives.
    ''' </summary>
    Friend Function GWModuleText(ByVal n As Integer) As String
        ' NameOf(GWModuleText) yields the function's own name, "GWModuleText". Renaming the
        ' function changes the prefix of every key it builds, and every matching resource entry
        ' would need the same change.
        Return ResourceLoader.GetString(NameOf(GWModuleText) & n)
    End Function
End Module
End Namespace

Namespace JalneVik.Resources
''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module StringsRes
    ''' <summary>
    ''' A module in JalneVik.Resources. Code in that namespace reaches these fields unqualified, and
    ''' they take precedence over fields with the same name in the enclosing JalneVik namespace.
    ''' </summary>
    Friend ReadOnly LORBEVANPolylineCoordinatesCapt As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinatesCapt))
    ''' <summary>
    ''' This field shares the key "HelpFileName" with JalneVik.LangRes119.HelpFileName, so both look
    ''' up the same entry.
    ''' </summary>
    Friend ReadOnly HelpFileName As String = ResourceLoader.GetString(NameOf(HelpFileName))
    Friend ReadOnly LORBEVANPolylineCoordinatesMetadataFile As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinatesMetadataFile))
    Friend ReadOnly LORBEVANPolylineCoordinatesName As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinatesName))
    Friend ReadOnly ET_GPBUFFER_InPolylines As String = ResourceLoader.GetString(NameOf(ET_GPBUFFER_InPolylines))
    Friend ReadOnly ET_GPBUFFER_InPolylines_par As String = ResourceLoader.GetString(NameOf(ET_GPBUFFER_InPolylines_par))
    Friend ReadOnly LORBEVANPolylineCoordinates_LengthUnit_Esri As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinates_LengthUnit_Esri))
    Friend ReadOnly LORBEVANPolylineCoordinates_LengthUnit_Esri_par As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinates_LengthUnit_Esri_par))
    Friend ReadOnly LORBEVANPolylineCoordinates_Content_Esri As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinates_Content_Esri))
    Friend ReadOnly LORBEVANPolylineCoordinates_Content_Esri_par As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinates_Content_Esri_par))
    Friend ReadOnly From1 As String = ResourceLoader.GetString(NameOf(From1))
    Friend ReadOnly From2 As String = ResourceLoader.GetString(NameOf(From2))
    Friend ReadOnly FromELevation As String = ResourceLoader.GetString(NameOf(FromELevation))
    Friend ReadOnly LORBEVANPolylineCoordinates_InputELevationRaster_Esri As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinates_InputELevationRaster_Esri))
    Friend ReadOnly LORBEVANPolylineCoordinates_InputELevationRaster_Esri_par As String = ResourceLoader.GetString(NameOf(LORBEVANPolylineCoordinates_InputELevationRaster_Esri_par))
    Friend ReadOnly Z10 As String = ResourceLoader.GetString(NameOf(Z10))
    Friend ReadOnly Z11 As String = ResourceLoader.GetString(NameOf(Z11))
    Friend ReadOnly ET_GPBUFFER_OutLinesProp As String = ResourceLoader.GetString(NameOf(ET_GPBUFFER_OutLinesProp))
    Friend ReadOnly ET_GPBUFFER_OutLinesProp_par As String = ResourceLoader.GetString(NameOf(ET_GPBUFFER_OutLinesProp_par))
    Friend ReadOnly Cannotprojectline As String = ResourceLoader.GetString(NameOf(Cannotprojectline))
    ''' <summary>
    ''' The last lookup of StringsRes. Cannotprojectline and Cannot2 are separate keys with separate
    ''' entries.
    ''' </summary>
    Friend ReadOnly Cannot2 As String = ResourceLoader.GetString(NameOf(Cannot2))
End Module
''' <summary>Texts read by key (Resources.GetString(key)); each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ResourceKeys
    ''' <summary>
    ''' A pass-through that hands any key string to ResourceLoader unchanged at each call. Unlike
    ''' the fields, a key built at run time can be looked up here.
    ''' </summary>
    Friend Function GetString(ByVal key As String) As String
        ' The call is qualified with ResourceLoader. Inside this module, an unqualified GetString
        ' would resolve to this same function and call itself without end.
        Return ResourceLoader.GetString(key)
    End Function
End Module
End Namespace

Namespace TorsaTec.Resources
''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module Strings
    ''' <summary>
    ''' Keys follow the identifiers, not their order in the file. Initialization runs in file order
    ''' (str77, str74, str13, and so on), but that order does not change which entry each field
    ''' receives.
    ''' </summary>
    Friend ReadOnly str77 As String = ResourceLoader.GetString(NameOf(str77))
    Friend ReadOnly str74 As String = ResourceLoader.GetString(NameOf(str74))
    Friend ReadOnly str13 As String = ResourceLoader.GetString(NameOf(str13))
    Friend ReadOnly str68 As String = ResourceLoader.GetString(NameOf(str68))
    Friend ReadOnly str71 As String = ResourceLoader.GetString(NameOf(str71))
    Friend ReadOnly str72 As String = ResourceLoader.GetString(NameOf(str72))
    Friend ReadOnly str65 As String = ResourceLoader.GetString(NameOf(str65))
    Friend ReadOnly str666 As String = ResourceLoader.GetString(NameOf(str666))
    ''' <summary>
    ''' The names in this module mix several styles, and each field's key is whatever its identifier
    ''' spells, regardless of style.
    ''' </summary>
    Friend ReadOnly Msg_StartProcess As String = ResourceLoader.GetString(NameOf(Msg_StartProcess))
    Friend ReadOnly lblProcessFine2 As String = ResourceLoader.GetString(NameOf(lblProcessFine2))
    Friend ReadOnly Msg_Description As String = ResourceLoader.GetString(NameOf(Msg_Description))
    Friend ReadOnly lblProcessFine3 As String = ResourceLoader.GetString(NameOf(lblProcessFine3))
    Friend ReadOnly str22 As String = ResourceLoader.GetString(NameOf(str22))
    Friend ReadOnly str9 As String = ResourceLoader.GetString(NameOf(str9))
    ''' <summary>
    ''' The last lookup of this module, run in the same one-time initialization as str77 at the top.
    ''' </summary>
    Friend ReadOnly str17 As String = ResourceLoader.GetString(NameOf(str17))
End Module
End Namespace

Namespace ET
''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module Catalog
    ''' <summary>
    ''' A literal backslash, the Windows directory separator. It is not looked up, so it is the same
    ''' in every run.
    ''' </summary>
    Friend ReadOnly kStringFolder As String = "\"
    ''' <summary>
    ''' Holds ".KMZ" with its leading dot. Code in namespace ET that writes extKMZ unqualified gets
    ''' this value, not the dotless JalneVik one.
    ''' </summary>
    Friend ReadOnly extKMZ As String = ".KMZ"
    ''' <summary>
    ''' The name must be qualified. Inside Catalog, a bare extKML would refer to this very field,
    ''' which has not yet been set while its own initializer runs. Reading the JalneVik field first
    ''' runs that module's whole initialization, so a failing lookup there makes Catalog fail to
    ''' initialize as well.
    ''' </summary>
    Friend ReadOnly extKML As String = JalneVik.LORBEVANGlobals88.extKML
End Module
''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ETTexts
    ''' <summary>
    ''' This lookup sits in its own module, apart from Catalog. Using Catalog's literal extensions
    ''' never triggers it, and reading this field never touches Catalog.
    ''' </summary>
    Friend ReadOnly kCreatingKML As String = ResourceLoader.GetString(NameOf(kCreatingKML))
End Module
End Namespace

Namespace SharedResources
''' <summary>Texts read by key; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module xmlFileUtilities
    ''' <summary>
    ''' Looks the key up anew on each call, with nothing cached. The key string is passed through as
    ''' given.
    ''' </summary>
    Friend Function readString(ByVal key As String) As String
        ' Same pass-through as ResourceKeys.GetString. The only difference is the namespace and
        ' name callers use to reach it.
        Return ResourceLoader.GetString(key)
    End Function
End Module
End Namespace

Namespace GWCommonClass
''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module cCommDeclare
    ''' <summary>
    ''' The only field of this module, so first use of cCommDeclare performs just this one lookup.
    ''' </summary>
    Friend ReadOnly gstrHcEtGeoWizardsHTMLPath As String = ResourceLoader.GetString(NameOf(gstrHcEtGeoWizardsHTMLPath))
End Module
End Namespace
