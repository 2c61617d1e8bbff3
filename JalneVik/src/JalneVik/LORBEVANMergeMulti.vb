' Defines a geoprocessing tool that merges a table of feature layers into one new output feature
' class, using a separate first input layer as the schema reference. The parameter list is built
' in a fixed order, and both Validate and Execute read the values by those same positions.
' Validate compares each table row's schema with the first input's schema. It also builds the
' output's field list from the first input and writes it back into the parameter. Execute decodes
' the inputs, handles an output that already exists, checks the license and key, and then calls
' FeatureMerger.MergeFeatureClasses_Multi, logging start, outcome and end through
' DialogHelper.WriteETLog.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports NorlaTro
Imports ETGWCommonApp
Imports App

Namespace JalneVik
Public Class LORBEVANMergeMulti
	Implements IGPFunction
	Implements IGPToolBackground

	''' <summary>
	''' Shared scratch value that Validate and Execute overwrite as they step through each
	''' parameter; it carries no meaning between calls.
	''' </summary>
	Dim pGPValue As IGPValue
	''' <summary>
	''' Caches the parameter definitions the first time Validate runs, so later validations reuse
	''' the same array instead of rebuilding it.
	''' </summary>
	Dim pParamInfo As IArray
	Dim pGPUtil As GPUtilities = New GPUtilities

	''' <summary>
	''' The setter ignores its value, so whether the tool may run in the background depends only on
	''' NativeMethods.EnableBackground.
	''' </summary>
	Public Property CanRunInBackground As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
		Get
			Return NativeMethods.EnableBackground()
		End Get
		Set(value As Boolean)
			' do nothing
		End Set
	End Property

	Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
		Get
			' Looks the display name up in resources using the class name plus "_DisplayName";
			' Execute also uses this text as the catalog entry in its log calls.
			Return sVelriVan.pProcessor.pResourceManager.GetString(Me.GetType().Name & "_DisplayName")
		End Get
	End Property

	Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
		Get
			Return CType(NameFactory.GetFunctionName(53), IName)
		End Get
	End Property

	Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
		Get
			Return 1086
		End Get
	End Property

	Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
		Get
			' Resolves the help file next to the running application's folder rather than the
			' working directory.
			Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
		Get
			Return Me.GetType().Name & ".xml"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
		Get
			Return Me.GetType().Name
		End Get
	End Property

	Private ReadOnly Property IGPFunction_DialogCLSID As UID Implements IGPFunction.DialogCLSID
		Get
			Return Nothing
		End Get
	End Property

	Private Function IGPFunction_GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
		Return Nothing
	End Function

	Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
		Return KeyTable.CheckLicensed()
	End Function

	''' <summary>
	''' Builds three parameters whose positions 0, 1 and 2 are hard-wired into Validate and Execute,
	''' so reordering them breaks both methods; any exception yields Nothing instead of a partial
	''' array.
	''' </summary>
	Private ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo
		Get
			Dim pUID As New UID
			Try
				pUID.Value = "{541E8DC7-D0FC-42bb-8686-08AEBA31B878}"

				' 0 Input Multiple Layers
				Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
				Dim pParam As IGPParameterEdit = New GPParameter
				With pParam
					.DataType = New GPFeatureLayerType
					.Value = New GPFeatureLayer
					.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = "Input multiple feature layers"
					.Enabled = True
					.Name = "Input_multiple_feature_layers"
					.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				End With
				pArray.Add(pParam)

				' 1 table of input feature layers
				Dim pMVT1 As IGPValueTableType = New GPValueTableType
				Dim pGPFeatureLayerType1 As IGPDataType = New GPFeatureLayerType
				' Registers feature layers as the single column type of the value table, which is
				' why Validate and Execute read column 0 of each row.
				pMVT1.AddDataType(pGPFeatureLayerType1, "{8A0E180F-8FCD-4fd9-B779-EBC006C8B288}", 100, Nothing)
				pParam = New GPParameter
				With pParam
					.DataType = pMVT1
					Dim pValuesTable3 As IGPValueTable = New GPValueTable
					pValuesTable3.AddDataType(pGPFeatureLayerType1)
					.Value = pValuesTable3
					.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = "Table of input feature layers"
					.Enabled = True
					.Name = "Table_of_input_feature_layers"
					.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
					' Attaches the custom control identified by pUID to the table parameter only.
					.ControlCLSID = pUID
				End With
				pArray.Add(pParam)

				' 2 output feature class
				pParam = New GPParameter
				With pParam
					.DataType = New DEFeatureClassType
					.Value = New DEFeatureClass
					.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
					.DisplayName = "Output feature class"
					.Enabled = True
					.Name = "Output_feature_class"
					.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				End With
				pArray.Add(pParam)

				Return pArray
			Catch
				Return Nothing
			End Try
		End Get
	End Property

	''' <summary>
	''' Runs the standard internal validation first, then adds this tool's checks on top of those
	''' messages; the result also carries the output schema that downstream tools will see.
	''' </summary>
	Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
		Dim pMessages As IGPMessages = New GPMessages

		Dim pGPParam As IGPParameter

		Dim pG_FC As IFeatureClass = Nothing
		Dim pS_FC As IFeatureClass = Nothing

		Dim pGPMessage As IGPMessage
		Dim pSchemaMessage As String = String.Empty

		Try
			NativeMethods.EnsureInitialized()

			If pParamInfo Is Nothing Then pParamInfo = ParameterInfo

			' Internal Validate()
			pMessages = pGPUtil.InternalValidate(pParamInfo, paramvalues, updateValues, True, envMgr)

			' Parameter 0 is handled before parameter 1 in this loop, which guarantees the
			' reference schema already exists when the table rows are compared against it.
			For i As Integer = 0 To pParamInfo.Count - 1
				pGPParam = pParamInfo.Element(i)
				pGPValue = pGPUtil.UnpackGPValue(paramvalues.Element(i))
				pGPMessage = pMessages.GetMessage(i)

				If Not pGPValue.IsEmpty Then
					If i = 0 Then

						' 0 input first feature layer
						If pGPUtil.Exists(pGPValue) Then
							Dim sPath As String = pGPValue.GetAsText
							If sPath.Contains(";") Then
								' A multi-value path is reduced to its first entry.
								sPath = PathNormalizer.FirstPath(sPath)
							End If
							pGPUtil.DecodeFeatureLayer(pGPValue, pG_FC, Nothing)
							' Stores the first input's schema text as the reference that every
							' table row must match.
							pSchemaMessage = NativeMethods.GetFCSchema(pG_FC)
						End If

					ElseIf i = 1 Then

						' 1 import table of s_fc
						Dim pVT_S As IGPValueTable = pGPValue
						Dim pGPValues_S(pVT_S.RecordCount) As IFeatureClass

						For row_s As Integer = 0 To pVT_S.RecordCount - 1
							' 从GPValueTable中取出s_fc的GPValue

							Dim pGPValue_S As IGPValue = pVT_S.GetValue(row_s, 0)
							Dim pS_Path As String = pGPValue_S.GetAsText
							If pS_Path.Contains(";") Then
								pS_Path = PathNormalizer.FirstPath(pS_Path)
							End If
							If Not pGPValue_S.IsEmpty Then
								If pGPUtil.Exists(pGPValue_S) Then
									Dim s_schema As String = String.Empty
									pGPUtil.DecodeFeatureLayer(pGPValue_S, pS_FC, Nothing)
									s_schema = NativeMethods.GetFCSchema(pS_FC)
									' Each mismatch replaces the error for this parameter, so the
									' message that remains names the last row that does not match.
									If Not s_schema = pSchemaMessage Then
										pMessages.ReplaceError(i, 2, pGPValue_S.GetAsText & " schema is not same as the first Input feature class.")
									End If
								End If
							End If
						Next
					ElseIf i = 2 Then

						' 2 output feature class
						Dim pOutput As String = pGPValue.GetAsText
						If pOutput.Contains(";") Then
							pOutput = PathNormalizer.FirstPath(pOutput)
						End If
						' The kind of output workspace decides how fields are converted: "fc" gets
						' geodatabase fields, "shp" or "dbf" gets shapefile fields, and any other
						' result is rejected.
						Dim pDir As String = FieldHelper.ParseDir(pOutput)
						If Not pDir = String.Empty Then
							Dim pInputParam As IGPParameter = paramvalues.Element(0)
							Dim pInputValue As IGPValue = pGPUtil.UnpackGPValue(pInputParam)
							Dim pInputDE As IDETable = pGPUtil.DecodeDETable(pInputValue)
							' Without a decodable first input there is no schema to derive, so
							' validation of the output stops here.
							If pInputDE Is Nothing Then Exit For
							Dim pInFC As IDEFeatureClass = CType(pInputDE, IDEFeatureClass)
							Dim pFlds As IFieldsEdit = pInputDE.Fields

							Dim pClone As IClone = CType(pFlds, IClone)
							' Fields are edited on a clone so the first input's own field set is
							' not changed.
							Dim pInFlds As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)

							Dim pOutFlds As IFields = Nothing
							If pDir = "fc" Then
								pOutFlds = FieldHelper.GetFCField(pInFlds, Nothing)
							ElseIf pDir = "shp" Or pDir = "dbf" Then
								Dim pCanCopy As Boolean = True
								' When the conversion check reports that the data cannot be
								' copied, the output is rejected before any fields are built.
								If FieldHelper.SchemaConvert(pOutput, pCanCopy) Then
									If pCanCopy = False Then '不能转本版本的数据(不能将低版本转到高版本)
										pMessages.ReplaceError(i, 2, pGPParam.DisplayName & " is not supported, Check Schema !")
										Exit For
									End If
								End If

								pOutFlds = FieldHelper.GetShpFCField(pInFlds)
							Else
								pMessages.ReplaceError(i, 2, pGPParam.DisplayName & " is not supported, Check Schema !")
								Exit For
							End If

							If Not pOutFlds Is Nothing Then
								pInFlds = CType(pOutFlds, IFieldsEdit)
							End If

							' Adds the ID field as an integer and the shape-length field as a
							' string when the converted field set lacks them, so the predicted
							' schema includes fields the merge output is expected to carry.
							Dim idx As Long = pInFlds.FindField(gc_fldID)
							If idx = -1 Then
								Dim pNewField As IFieldEdit = New Field
								pNewField.Name_2 = gc_fldID
								pNewField.Type_2 = esriFieldType.esriFieldTypeInteger
								pInFlds.AddField(pNewField)
							End If

							idx = pInFlds.FindField(gc_fldShape_Length)
							If idx = -1 Then
								Dim pNewField As IFieldEdit = New Field
								pNewField.Name_2 = gc_fldShape_Length
								pNewField.Type_2 = esriFieldType.esriFieldTypeString
								pInFlds.AddField(pNewField)
							End If

							' Edits a clone of the output value, giving it the first input's shape
							' type and the derived fields, then packs it back into the parameter
							' so the schema is visible after validation.
							Dim pCopy As IClone = CType(pGPValue, IClone)
							Dim pValue As IGPValue = CType(pCopy.Clone, IGPValue)
							Dim pGPFC As IDEFeatureClass = CType(pValue, IDEFeatureClass)
							pGPFC.ShapeType = pInFC.ShapeType
							Dim pDETable As IDETable = CType(pGPFC, IDETable)
							pDETable.Fields = pInFlds

							pValue = CType(pDETable, IGPValue)

							pGPUtil.PackGPValue(pValue, paramvalues.Element(i))
						End If
					End If
				End If
			Next i

			Return pMessages
		Catch
			pMessages.AddError(2, "An error occured when validating parameters (" & Err.Description & ")")
			Return pMessages
		End Try
	End Function

	Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
		Dim pFrom_FC As IFeatureClass = Nothing
		Dim pTo_FC As IFeatureClass = Nothing

		Dim bProgressOpen As Boolean = False
		Try
			' This local variable hides the cached field, so Execute works on the values it was
			' given, not on the parameter definitions.
			Dim pParamInfo As IArray = paramvalues

			' Individual parameters
			' 0 input multiple layers
			Dim pGPParam As IGPParameter = pParamInfo.Element(0)
			pGPValue = pGPParam.Value
			If TypeOf pGPValue Is IGPVariable Then
				pGPValue = pGPUtil.UnpackGPValue(pGPValue)
			End If
			pGPUtil.DecodeFeatureLayer(pGPValue, pFrom_FC, Nothing)

			' 1 import table of s_fc
			pGPParam = pParamInfo.Element(1)
			pGPValue = pGPParam.Value
			If TypeOf pGPValue Is IGPVariable Then
				pGPValue = pGPUtil.UnpackGPValue(pGPValue)
			End If
			Dim pVT_S As IGPValueTable = pGPValue
			' A VB array declared with RecordCount has RecordCount+1 slots, and slots for empty or
			' missing rows stay Nothing; the whole array is passed to the merger as is.
			Dim pMultipleValues(pVT_S.RecordCount) As IFeatureClass

			For row_s As Integer = 0 To pVT_S.RecordCount - 1
				' 从GPValueTable中取出s_fc的GPValue

				Dim pGPValue_S As IGPValue = pVT_S.GetValue(row_s, 0)
				If Not pGPValue_S.IsEmpty Then
					If pGPUtil.Exists(pGPValue_S) Then
						pGPUtil.DecodeFeatureLayer(pGPValue_S, pTo_FC, Nothing)
						pMultipleValues(row_s) = pTo_FC
					End If
				End If
			Next

			' 2 output feature class
			pGPParam = pParamInfo.Element(2)
			pGPValue = pGPParam.Value
			If TypeOf pGPValue Is IGPVariable Then
				pGPValue = pGPUtil.UnpackGPValue(pGPValue)
			End If
			Dim pOutput As String = pGPValue.GetAsText

			Dim pSettings As IGeoProcessorSettings = envMgr
			Dim pOutVal As IGPValue = Nothing
			' An existing output is an error when overwrite is off; when it is on, the output is
			' only remembered here and deleted later.
			If pGPUtil.Exists(pGPValue) Then
				If pSettings.OverwriteOutput = True Then
					pOutVal = pGPValue
				Else
					message.AddError(2, pOutput & " already existed, overwrite option is turned off !")
					Exit Sub
				End If
			End If


			' 试用版拒绝启动:
			If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
				Call NativeMethods.SystemMessage(sternG)
				Exit Sub
			End If

			' 加密验证
			If Not KeyTable.CheckKeyCode(KeyTable.GetKey()) Then
				Call NativeMethods.SystemMessage(sternG)
				Exit Sub
			End If

			If pOutVal IsNot Nothing Then
				message.AddWarning(pOutput & " already existed, overwritten !")
				pGPUtil.Delete(pOutVal)
			End If

			Dim sSource As String = "NorlaTro"
			Dim sCatalog As String = DisplayName
			Dim sEvent As String = "E-2"
			Dim bLogSuccess As Boolean = True
			' Setting bProgressOpen right after the start entry ensures the Catch block writes the
			' closing "E-0" entry only when a start entry was written.
			DialogHelper.WriteETLog(sEvent, sCatalog, bLogSuccess)
			bProgressOpen = True

			' Merges the table's feature classes into pOutput, with pFrom_FC passed as the
			' reference input; Nothing signals failure.
			Dim pFC As IFeatureClass = FeatureMerger.MergeFeatureClasses_Multi(pMultipleValues, pFrom_FC, pOutput)
			' On failure the tool logs "W-30", then closes with "E-0", and exits without adding a
			' success message.
			If pFC Is Nothing Then
				message.AddError(2, NoName & sCatalog & sSource)
				sEvent = "W-30"
				bLogSuccess = True
				DialogHelper.WriteETLog(sEvent, sCatalog, bLogSuccess)
				sEvent = "E-0"
				Dim sEmpty As String = ""
				bLogSuccess = False
				DialogHelper.WriteETLog(sEvent, sEmpty, bLogSuccess)
				Exit Sub
			End If

			' On success the tool logs "W-31" with the catalog name, then the same closing "E-0"
			' entry.
			sEvent = "W-31"
			bLogSuccess = True
			DialogHelper.WriteETLog(sEvent, sCatalog, bLogSuccess)
			sEvent = "E-0"
			Dim sNone As String = ""
			bLogSuccess = False
			DialogHelper.WriteETLog(sEvent, sNone, bLogSuccess)

		Catch
			message.AddError(2, "An error occured when executing (" & Err.Description)
			' The closing log entry is written even when the merge throws, provided the start
			' entry was logged.
			If bProgressOpen Then DialogHelper.WriteETLog("E-0", "", False)
		End Try
	End Sub


End Class
End Namespace
