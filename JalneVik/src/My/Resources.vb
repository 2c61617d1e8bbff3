' The My.Resources texts the files read. The project holds no resource file for them: each answers
' as ResourceLoader does.
Imports App

Namespace My.Resources

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
<Global.Microsoft.VisualBasic.HideModuleName()>
Friend Module Resources
    ''' <summary>Looks texts up by key; each is a placeholder as ResourceLoader gives it.</summary>
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager = New PlaceholderResourceManager()
    ''' <summary>
    ''' Each field here is read-only and gets its value once, when the module is first used, by
    ''' passing its own name to ResourceLoader.GetString. NameOf(ALPointField1118) yields the text
    ''' "ALPointField1118", so the key is always the field's identifier. Renaming a field changes
    ''' the key it asks for.
    ''' </summary>
    Friend ReadOnly ALPointField1118 As String = ResourceLoader.GetString(NameOf(ALPointField1118))
    Friend ReadOnly ALIllegalDefault As String = ResourceLoader.GetString(NameOf(ALIllegalDefault))
    Friend ReadOnly ALOKToOverWrite1116 As String = ResourceLoader.GetString(NameOf(ALOKToOverWrite1116))
    ''' <summary>
    ''' Callers can write My.Resources.ALExistAndNoOver1115 without naming the module, because a
    ''' module's members are promoted into the namespace that holds it, here My.Resources.
    ''' </summary>
    Friend ReadOnly ALExistAndNoOver1115 As String = ResourceLoader.GetString(NameOf(ALExistAndNoOver1115))
    ''' <summary>
    ''' The value is fixed at first use, so whatever ResourceLoader would return for this name later
    ''' never reaches the field. Only the ResourceManager property below asks ResourceLoader again
    ''' on each call.
    ''' </summary>
    Friend ReadOnly GPLinesWithoutAttributes As String = ResourceLoader.GetString(NameOf(GPLinesWithoutAttributes))
    Friend ReadOnly GPBuildPolygonZTINFunctionDis As String = ResourceLoader.GetString(NameOf(GPBuildPolygonZTINFunctionDis))
    Friend ReadOnly EnumPropertyZFactor As String = ResourceLoader.GetString(NameOf(EnumPropertyZFactor))
    Friend ReadOnly GPErrorInTinOutput As String = ResourceLoader.GetString(NameOf(GPErrorInTinOutput))
    Friend ReadOnly EnumPropertyGrid As String = ResourceLoader.GetString(NameOf(EnumPropertyGrid))
    Friend ReadOnly EnumPropertyInputValue As String = ResourceLoader.GetString(NameOf(EnumPropertyInputValue))
    Friend ReadOnly EnumPropertyResetZFactor As String = ResourceLoader.GetString(NameOf(EnumPropertyResetZFactor))
    Friend ReadOnly GpHelp1113 As String = ResourceLoader.GetString(NameOf(GpHelp1113))
    Friend ReadOnly GPBuildPolygonZTIN As String = ResourceLoader.GetString(NameOf(GPBuildPolygonZTIN))
    Friend ReadOnly TinValueControlDlg As String = ResourceLoader.GetString(NameOf(TinValueControlDlg))
    ''' <summary>
    ''' ALPointInput and ALPointInput1 are two separate lookups, under "ALPointInput" and
    ''' "ALPointInput1". The trailing digit is only part of the name passed in, and nothing in this
    ''' code ties the two values together.
    ''' </summary>
    Friend ReadOnly ALPointInput As String = ResourceLoader.GetString(NameOf(ALPointInput))
    Friend ReadOnly ALPointInput1 As String = ResourceLoader.GetString(NameOf(ALPointInput1))
    Friend ReadOnly GPBuildPolygonZTINOutDis As String = ResourceLoader.GetString(NameOf(GPBuildPolygonZTINOutDis))
    Friend ReadOnly GPBuildPolygonZTINOut As String = ResourceLoader.GetString(NameOf(GPBuildPolygonZTINOut))
    Friend ReadOnly GPShapeFieldNameDis As String = ResourceLoader.GetString(NameOf(GPShapeFieldNameDis))
    Friend ReadOnly GPShapeFieldNameDis1 As String = ResourceLoader.GetString(NameOf(GPShapeFieldNameDis1))
    Friend ReadOnly GpZminDisplayName As String = ResourceLoader.GetString(NameOf(GpZminDisplayName))
    Friend ReadOnly GpZminDis As String = ResourceLoader.GetString(NameOf(GpZminDis))
    Friend ReadOnly GPZMaxDisName As String = ResourceLoader.GetString(NameOf(GPZMaxDisName))
    Friend ReadOnly GpZMaxDis As String = ResourceLoader.GetString(NameOf(GpZMaxDis))
    Friend ReadOnly StartEditingAndValidLayer As String = ResourceLoader.GetString(NameOf(StartEditingAndValidLayer))
    ''' <summary>
    ''' Lowercase prefixes such as msg and lab stay in the key, because NameOf keeps the
    ''' identifier's spelling and case as declared. This field therefore asks for "msgNoValidData".
    ''' </summary>
    Friend ReadOnly msgNoValidData As String = ResourceLoader.GetString(NameOf(msgNoValidData))
    Friend ReadOnly labHelpText As String = ResourceLoader.GetString(NameOf(labHelpText))
    Friend ReadOnly ExitTool As String = ResourceLoader.GetString(NameOf(ExitTool))
    Friend ReadOnly msgCancelImport As String = ResourceLoader.GetString(NameOf(msgCancelImport))
    Friend ReadOnly UpdateCategory1 As String = ResourceLoader.GetString(NameOf(UpdateCategory1))
    Friend ReadOnly UpdateCategory2 As String = ResourceLoader.GetString(NameOf(UpdateCategory2))
    Friend ReadOnly DuplicateMergeGDB As String = ResourceLoader.GetString(NameOf(DuplicateMergeGDB))
    Friend ReadOnly WarnEmptyInput As String = ResourceLoader.GetString(NameOf(WarnEmptyInput))
    Friend ReadOnly DataExportedToGDB As String = ResourceLoader.GetString(NameOf(DataExportedToGDB))
    Friend ReadOnly SummaryOut As String = ResourceLoader.GetString(NameOf(SummaryOut))
    ''' <summary>
    ''' The key is spelt exactly as the field is, "ErrOuputGDB". Changing the field's spelling
    ''' changes what is looked up, and every file that reads the field must change with it.
    ''' </summary>
    Friend ReadOnly ErrOuputGDB As String = ResourceLoader.GetString(NameOf(ErrOuputGDB))
    Friend ReadOnly StackOut As String = ResourceLoader.GetString(NameOf(StackOut))
    Friend ReadOnly WarnNoXYData As String = ResourceLoader.GetString(NameOf(WarnNoXYData))
    Friend ReadOnly SpecifiInputFC As String = ResourceLoader.GetString(NameOf(SpecifiInputFC))
    Friend ReadOnly msgImport As String = ResourceLoader.GetString(NameOf(msgImport))
    Friend ReadOnly PtShapeResultName As String = ResourceLoader.GetString(NameOf(PtShapeResultName))
    Friend ReadOnly BigToleranceToBacklinks As String = ResourceLoader.GetString(NameOf(BigToleranceToBacklinks))
    Friend ReadOnly mExit As String = ResourceLoader.GetString(NameOf(mExit))
    ''' <summary>
    ''' mCancel, mExit and the other m-prefixed fields are each their own key. Two fields in this
    ''' module never share a lookup, since each passes only its own name.
    ''' </summary>
    Friend ReadOnly mCancel As String = ResourceLoader.GetString(NameOf(mCancel))
    Friend ReadOnly mDataset As String = ResourceLoader.GetString(NameOf(mDataset))
    Friend ReadOnly mAlreadyExists As String = ResourceLoader.GetString(NameOf(mAlreadyExists))
    Friend ReadOnly mPerformedSuccessfully As String = ResourceLoader.GetString(NameOf(mPerformedSuccessfully))
    Friend ReadOnly mLayerExists As String = ResourceLoader.GetString(NameOf(mLayerExists))
    Friend ReadOnly mIntersectPolylineAtPointWarning As String = ResourceLoader.GetString(NameOf(mIntersectPolylineAtPointWarning))
    Friend ReadOnly mSelectSourceDataset As String = ResourceLoader.GetString(NameOf(mSelectSourceDataset))
    Friend ReadOnly mSrs As String = ResourceLoader.GetString(NameOf(mSrs))
    ''' <summary>
    ''' For names with an underscore, the whole identifier is the key.
    ''' NameOf(ResETGeoWizTools_ETGeneralizeDisplayname) gives
    ''' "ResETGeoWizTools_ETGeneralizeDisplayname", not just the part after the underscore.
    ''' </summary>
    Friend ReadOnly ResETGeoWizTools_ETGeneralizeDisplayname As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_ETGeneralizeDisplayname))
    Friend ReadOnly ResETGeoWizTools_ETGeneralizeHelpFile9 As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_ETGeneralizeHelpFile9))
    Friend ReadOnly ResETGeoWizTools_ETGeneralizeMetadata99 As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_ETGeneralizeMetadata99))
    Friend ReadOnly ResETGeoWizTools_ETGeneralize As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_ETGeneralize))
    Friend ReadOnly ResETGeoWizTools_PGInpolylineFeatures As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGInpolylineFeatures))
    Friend ReadOnly ResETGeoWizTools_PGInpolylineFeatures9 As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGInpolylineFeatures9))
    Friend ReadOnly ResETGeoWizTools_PGOutlineFeatures As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGOutlineFeatures))
    Friend ReadOnly ResETGeoWizTools_PGOutlineFeatures9 As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGOutlineFeatures9))
    Friend ReadOnly ResETGeoWizTools_PGMaxDeviation As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGMaxDeviation))
    Friend ReadOnly ResETGeoWizTools_PGMaxDeviation9 As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGMaxDeviation9))
    Friend ReadOnly ResETGeoWizTools_ContainsTransformationFields As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_ContainsTransformationFields))
    Friend ReadOnly ResETGeoWizTools_NotSupportedGeometryType As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_NotSupportedGeometryType))
    Friend ReadOnly ResETGeoWizTools_MaxDevi As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_MaxDevi))
    Friend ReadOnly ResETGeoWizTools_PGMaxDeviationError As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGMaxDeviationError))
    ''' <summary>
    ''' ResetGeneral_ErrorOccurred sits among the ResETGeoWizTools_ fields but has its own prefix.
    ''' Its key is "ResetGeneral_ErrorOccurred", with the field's own casing.
    ''' </summary>
    Friend ReadOnly ResetGeneral_ErrorOccurred As String = ResourceLoader.GetString(NameOf(ResetGeneral_ErrorOccurred))
    Friend ReadOnly ResETGeoWizTools_SubInValidate As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_SubInValidate))
    Friend ReadOnly ResETGeoWizTools_CanBeOverwrute As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_CanBeOverwrute))
    Friend ReadOnly ResETGeoWizTools_AlreadyExists As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_AlreadyExists))
    Friend ReadOnly ResETGeoWizTools_PGDisplayname As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGDisplayname))
    Friend ReadOnly ResETGeoWizTools_PGUseEqualMaxDev As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_PGUseEqualMaxDev))
    Friend ReadOnly ResETGeoWizTools_CouldNotBeGenerals As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_CouldNotBeGenerals))
    Friend ReadOnly ResETGeoWizTools_ETConvolveDisplayname As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_ETConvolveDisplayname))
    Friend ReadOnly ResETGeoWizTools_FINISHED As String = ResourceLoader.GetString(NameOf(ResETGeoWizTools_FINISHED))
    Friend ReadOnly ResetGeneral_MacroError As String = ResourceLoader.GetString(NameOf(ResetGeneral_MacroError))
    Friend ReadOnly LORBEVANSplitPolylines1 As String = ResourceLoader.GetString(NameOf(LORBEVANSplitPolylines1))
    ''' <summary>
    ''' strHelpFile is read like every other field here. Whatever ResourceLoader.GetString returns
    ''' for "strHelpFile" is kept as it is, with no further handling in this module.
    ''' </summary>
    Friend ReadOnly strHelpFile As String = ResourceLoader.GetString(NameOf(strHelpFile))
    Friend ReadOnly ETGWsplitPolylinesByAngleMD As String = ResourceLoader.GetString(NameOf(ETGWsplitPolylinesByAngleMD))
    Friend ReadOnly strPolylineLayer As String = ResourceLoader.GetString(NameOf(strPolylineLayer))
    Friend ReadOnly strPolylineLayerResultant As String = ResourceLoader.GetString(NameOf(strPolylineLayerResultant))
    Friend ReadOnly strMethod As String = ResourceLoader.GetString(NameOf(strMethod))
    ''' <summary>
    ''' The five strMethodparams fields are five separate lookups. The digit after "params" is just
    ''' one character of each key, for example "strMethodparams1Free".
    ''' </summary>
    Friend ReadOnly strMethodparams1Free As String = ResourceLoader.GetString(NameOf(strMethodparams1Free))
    Friend ReadOnly strMethodparams2SnapAngles As String = ResourceLoader.GetString(NameOf(strMethodparams2SnapAngles))
    Friend ReadOnly strMethodparams3ChangeDirection As String = ResourceLoader.GetString(NameOf(strMethodparams3ChangeDirection))
    Friend ReadOnly strMethodparams4PolylineEnds As String = ResourceLoader.GetString(NameOf(strMethodparams4PolylineEnds))
    Friend ReadOnly strMethodparams5PolylineMiddle As String = ResourceLoader.GetString(NameOf(strMethodparams5PolylineMiddle))
    Friend ReadOnly strAngularThr As String = ResourceLoader.GetString(NameOf(strAngularThr))
    ''' <summary>
    ''' The strFichaNewField_ fields differ only after the underscore, so each suffix, such as _Sum,
    ''' _Join or _Copy, yields a distinct key.
    ''' </summary>
    Friend ReadOnly strFichaNewField_Sum As String = ResourceLoader.GetString(NameOf(strFichaNewField_Sum))
    Friend ReadOnly strFichaNewField_Join As String = ResourceLoader.GetString(NameOf(strFichaNewField_Join))
    Friend ReadOnly strFichaNewField_Copy As String = ResourceLoader.GetString(NameOf(strFichaNewField_Copy))
    Friend ReadOnly strFichaNewField_StatisticsFunction_Count As String = ResourceLoader.GetString(NameOf(strFichaNewField_StatisticsFunction_Count))
    Friend ReadOnly strFichaNewField_StatisticsFunction_IDmax As String = ResourceLoader.GetString(NameOf(strFichaNewField_StatisticsFunction_IDmax))
    Friend ReadOnly strField As String = ResourceLoader.GetString(NameOf(strField))
    Friend ReadOnly strFichaNewField_Strategy As String = ResourceLoader.GetString(NameOf(strFichaNewField_Strategy))
    Friend ReadOnly strFichaNewField_Strategy2 As String = ResourceLoader.GetString(NameOf(strFichaNewField_Strategy2))
    Friend ReadOnly strAdditional As String = ResourceLoader.GetString(NameOf(strAdditional))
    Friend ReadOnly strMethodIncorrect As String = ResourceLoader.GetString(NameOf(strMethodIncorrect))
    Friend ReadOnly strGPwarnThresholdAngle As String = ResourceLoader.GetString(NameOf(strGPwarnThresholdAngle))
    Friend ReadOnly strNewConcLabel As String = ResourceLoader.GetString(NameOf(strNewConcLabel))
    Friend ReadOnly strNewConcLabelError As String = ResourceLoader.GetString(NameOf(strNewConcLabelError))
    Friend ReadOnly strExceptionError As String = ResourceLoader.GetString(NameOf(strExceptionError))
    Friend ReadOnly strWarningExists As String = ResourceLoader.GetString(NameOf(strWarningExists))
    Friend ReadOnly strErrorExists As String = ResourceLoader.GetString(NameOf(strErrorExists))
    Friend ReadOnly strGPErrorSnappingAngle As String = ResourceLoader.GetString(NameOf(strGPErrorSnappingAngle))
    Friend ReadOnly strGParrowcomb As String = ResourceLoader.GetString(NameOf(strGParrowcomb))
    Friend ReadOnly strFieldIsNew As String = ResourceLoader.GetString(NameOf(strFieldIsNew))
    Friend ReadOnly strNotAvaliableField As String = ResourceLoader.GetString(NameOf(strNotAvaliableField))
    Friend ReadOnly strGPREquiresArcEd As String = ResourceLoader.GetString(NameOf(strGPREquiresArcEd))
    Friend ReadOnly strLORBEVANSplitPolylines As String = ResourceLoader.GetString(NameOf(strLORBEVANSplitPolylines))
    Friend ReadOnly strErrorSplitNoResult As String = ResourceLoader.GetString(NameOf(strErrorSplitNoResult))
    Friend ReadOnly strGPREndOk As String = ResourceLoader.GetString(NameOf(strGPREndOk))
    Friend ReadOnly strGPREExecuteError As String = ResourceLoader.GetString(NameOf(strGPREExecuteError))
    Friend ReadOnly ParamDispersePointsFC As String = ResourceLoader.GetString(NameOf(ParamDispersePointsFC))
    Friend ReadOnly ParamOutputPoints_DerivedOutputPoints As String = ResourceLoader.GetString(NameOf(ParamOutputPoints_DerivedOutputPoints))
    ''' <summary>
    ''' ArcObjects_MinimumDistance and ArcObjectsPlanar look alike but are distinct keys. One has an
    ''' underscore after "ArcObjects" and the other has none, and NameOf keeps that difference.
    ''' </summary>
    Friend ReadOnly ArcObjects_MinimumDistance As String = ResourceLoader.GetString(NameOf(ArcObjects_MinimumDistance))
    Friend ReadOnly ArcObjects_DistanceMethod As String = ResourceLoader.GetString(NameOf(ArcObjects_DistanceMethod))
    Friend ReadOnly ArcObjectsPlanar As String = ResourceLoader.GetString(NameOf(ArcObjectsPlanar))
    Friend ReadOnly ArcObjectsGeodesic As String = ResourceLoader.GetString(NameOf(ArcObjectsGeodesic))
    ''' <summary>
    ''' The r-numbered fields are looked up under names such as "r121349". The digits carry no
    ''' meaning in this code beyond being part of the key.
    ''' </summary>
    Friend ReadOnly r121349 As String = ResourceLoader.GetString(NameOf(r121349))
    Friend ReadOnly r121346 As String = ResourceLoader.GetString(NameOf(r121346))
    Friend ReadOnly r121427 As String = ResourceLoader.GetString(NameOf(r121427))
    Friend ReadOnly r121193 As String = ResourceLoader.GetString(NameOf(r121193))
    Friend ReadOnly r121267 As String = ResourceLoader.GetString(NameOf(r121267))
    Friend ReadOnly r121472 As String = ResourceLoader.GetString(NameOf(r121472))
    Friend ReadOnly r121535 As String = ResourceLoader.GetString(NameOf(r121535))
    Friend ReadOnly r121595 As String = ResourceLoader.GetString(NameOf(r121595))
    Friend ReadOnly r121639 As String = ResourceLoader.GetString(NameOf(r121639))
    Friend ReadOnly r121666 As String = ResourceLoader.GetString(NameOf(r121666))
    Friend ReadOnly r121675 As String = ResourceLoader.GetString(NameOf(r121675))
    Friend ReadOnly r121693 As String = ResourceLoader.GetString(NameOf(r121693))
    Friend ReadOnly r121705 As String = ResourceLoader.GetString(NameOf(r121705))
    Friend ReadOnly r121700 As String = ResourceLoader.GetString(NameOf(r121700))
    ''' <summary>
    ''' str41_1 asks for "str41_1", because the underscore and digits pass through NameOf unchanged.
    ''' </summary>
    Friend ReadOnly str41_1 As String = ResourceLoader.GetString(NameOf(str41_1))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module Dialogs
    ''' <summary>
    ''' Dialogs is a second module in the same namespace, so its fields are promoted too and
    ''' reachable as My.Resources.GPName2240. If two of these modules promoted the same name, an
    ''' unqualified reference to it would be ambiguous, so field names are kept distinct across all
    ''' of them.
    ''' </summary>
    Friend ReadOnly GPName2240 As String = ResourceLoader.GetString(NameOf(GPName2240))
    Friend ReadOnly layerInputLineLayer As String = ResourceLoader.GetString(NameOf(layerInputLineLayer))
    Friend ReadOnly layerInputLineLayer1 As String = ResourceLoader.GetString(NameOf(layerInputLineLayer1))
    Friend ReadOnly OutputReNodelLayer As String = ResourceLoader.GetString(NameOf(OutputReNodelLayer))
    Friend ReadOnly layerOutputReNodeLayer As String = ResourceLoader.GetString(NameOf(layerOutputReNodeLayer))
    ''' <summary>
    ''' NameOf gives only the simple name, so the module a field sits in plays no part in its key.
    ''' Moved to another module, LicenseFileExceptionMessage would still ask for
    ''' "LicenseFileExceptionMessage".
    ''' </summary>
    Friend ReadOnly LicenseFileExceptionMessage As String = ResourceLoader.GetString(NameOf(LicenseFileExceptionMessage))
    Friend ReadOnly GPNewsFeeds As String = ResourceLoader.GetString(NameOf(GPNewsFeeds))
    Friend ReadOnly NewsFeedStartHere As String = ResourceLoader.GetString(NameOf(NewsFeedStartHere))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ToolsToolboxAliases
    ''' <summary>
    ''' ToolBoxAlias91 and the ReNode fields follow the same rule. Each passes its own identifier,
    ''' and the module name ToolsToolboxAliases is not part of the key.
    ''' </summary>
    Friend ReadOnly ToolBoxHelpReNode As String = ResourceLoader.GetString(NameOf(ToolBoxHelpReNode))
    Friend ReadOnly ToolBoxMetaDataReNode As String = ResourceLoader.GetString(NameOf(ToolBoxMetaDataReNode))
    Friend ReadOnly ToolBoxAlias91 As String = ResourceLoader.GetString(NameOf(ToolBoxAlias91))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module Tables
    ''' <summary>
    ''' FNODE and TNODE are read as the keys "FNODE" and "TNODE", like any other text here. Grouping
    ''' them under a module named Tables has no effect on the lookup.
    ''' </summary>
    Friend ReadOnly FieldTypeStr As String = ResourceLoader.GetString(NameOf(FieldTypeStr))
    Friend ReadOnly Shape_Length As String = ResourceLoader.GetString(NameOf(Shape_Length))
    Friend ReadOnly FNODE As String = ResourceLoader.GetString(NameOf(FNODE))
    Friend ReadOnly TNODE As String = ResourceLoader.GetString(NameOf(TNODE))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ParameterString
    ''' <summary>
    ''' NumberValue and NumberShortValue are two independent keys. Neither is derived from the
    ''' other.
    ''' </summary>
    Friend ReadOnly NumberValue As String = ResourceLoader.GetString(NameOf(NumberValue))
    Friend ReadOnly NumberShortValue As String = ResourceLoader.GetString(NameOf(NumberShortValue))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module Parameters
    ''' <summary>
    ''' TargetField and ApnField are promoted as My.Resources.TargetField and My.Resources.ApnField,
    ''' because no type in the namespace shares either name.
    ''' </summary>
    Friend ReadOnly TargetField As String = ResourceLoader.GetString(NameOf(TargetField))
    Friend ReadOnly ApnField As String = ResourceLoader.GetString(NameOf(ApnField))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ProcessorStr
    ''' <summary>
    ''' The module and this field share the name ProcessorStr. Inside the module,
    ''' NameOf(ProcessorStr) resolves to the field and still gives "ProcessorStr". From outside,
    ''' My.Resources.ProcessorStr names the module type, so callers need
    ''' My.Resources.ProcessorStr.ProcessorStr to reach this field.
    ''' </summary>
    Friend ReadOnly ProcessorStr As String = ResourceLoader.GetString(NameOf(ProcessorStr))
    ''' <summary>
    ''' ProcessorStr1 has no type of the same name, so it is promoted without a clash and
    ''' My.Resources.ProcessorStr1 reaches it directly.
    ''' </summary>
    Friend ReadOnly ProcessorStr1 As String = ResourceLoader.GetString(NameOf(ProcessorStr1))
End Module

''' <summary>Texts the files read under these names; each is a placeholder as ResourceLoader gives it.</summary>
Friend Module ErrorMessages
    ''' <summary>
    ''' The number in each ErrorString name is only part of its key. ErrorString156 and
    ''' ErrorString158 are looked up separately.
    ''' </summary>
    Friend ReadOnly ErrorString3551 As String = ResourceLoader.GetString(NameOf(ErrorString3551))
    Friend ReadOnly ErrorString156 As String = ResourceLoader.GetString(NameOf(ErrorString156))
    Friend ReadOnly ErrorString158 As String = ResourceLoader.GetString(NameOf(ErrorString158))
End Module

''' <summary>A resource manager with no resources: each key answers as ResourceLoader does.</summary>
Friend Class PlaceholderResourceManager
    Inherits Global.System.Resources.ResourceManager
    ''' <summary>
    ''' Each call asks ResourceLoader again instead of reading a cached field. Text fetched through
    ''' ResourceManager.GetString("mExit") and the field My.Resources.mExit come from the same
    ''' source, but the field was read once at first use.
    ''' </summary>
    Public Overrides Function GetString(ByVal name As String) As String
        Return ResourceLoader.GetString(name)
    End Function
    ''' <summary>
    ''' The culture argument is ignored: GetString("mExit", anyCulture) returns exactly what
    ''' GetString("mExit") does. Switching the UI culture gives no different text through this
    ''' manager.
    ''' </summary>
    Public Overrides Function GetString(ByVal name As String, ByVal culture As Global.System.Globalization.CultureInfo) As String
        Return ResourceLoader.GetString(name)
    End Function
End Class
End Namespace
