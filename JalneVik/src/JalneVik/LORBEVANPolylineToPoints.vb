' Defines a geoprocessing tool that turns the polyline features of an input layer into a new point
' feature class. ParameterInfo declares eight parameters in a fixed order, and Validate and
' Execute both read them by that position (0 = input layer, 1 = output class, 2 = point type, 3 to
' 7 = Boolean options). Validate works out the output schema while the user edits the dialog: it
' copies the input fields, adds the extra point fields and sets the geometry type. Execute checks
' the overwrite flag and the license, deletes any existing output and then has
' FeatureClassBuilder2 build the points. It sets a pair of environment settings around that build
' and resets them on success, on failure and on exceptions.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Geoprocessing function and background-tool implementation; the host calls ParameterInfo,
''' Validate and Execute through the two interfaces.
''' </summary>
Public Class LORBEVANPolylineToPoints
	Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
	Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground


#Region "Variables"
	''' <summary>
	''' Scratch value shared by Validate and Execute; each parameter read overwrites it, so it never
	''' carries meaning from one call to the next.
	''' </summary>
	Private pInValue As IGPValue
	''' <summary>
	''' This is filled by ParameterInfo on the first Validate call and is then reused. Execute
	''' reads its run values through a local array and leaves this one as it is.
	''' </summary>
	Private pParamarray As IArray
	''' <summary>
	''' One GPUtilities instance serves every unpack, pack, existence check, validation and delete
	''' in this class.
	''' </summary>
	Private pGPUtil As IGPUtilities = New GPUtilities
	''' <summary>
	''' Set by Validate from parameter 2, the point-type choice, despite its name; later in the same
	''' Validate call it decides whether one optional field is added.
	''' </summary>
	Private m_sOutputPointFC As String = String.Empty
#End Region

	Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
		Get
			' The getter always defers to the native check, so assigning this property has no
			' effect on the reported value.
			Return NativeMethods.IsBackgroundProcessingEnabled()
		End Get
		Set(ByVal value As Boolean)

		End Set
	End Property

	Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
		Get
			Return ResourceLoader.GetString(12567)
		End Get
	End Property

	Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
		Get
			' Tool name object built by the shared factory from an index.
			Return NameFactory.CreateToolName(15)
		End Get
	End Property

	Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
		Get
			Return 1029
		End Get
	End Property

	Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
		Get
			Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
		End Get
	End Property

	Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
		Get
			Return ResourceLoader.GetString(163200)
		End Get
	End Property

	Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
		Get
			Return ResourceLoader.GetString(2536)
		End Get
	End Property

	Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
		Get
			Return Nothing
		End Get
	End Property

	Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
		Return Nothing
	End Function

	Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
		Return KeyTable.IsLicensed()
	End Function

	''' <summary>
	''' Builds a fresh array of eight parameters on every read, in the order Validate and Execute
	''' index them, so adding or reordering parameters means updating every Element(n) call below.
	''' Any exception while building returns Nothing instead of a partial array.
	''' </summary>
	Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
		Get
			Dim pUID As IUID = New UID
			Try
				Dim pParamarray As IArray = New Array

				Dim pInputFeaturesParam As IGPParameterEdit3 = New GPParameter

				Dim pInputFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
				' Restricts the input to polyline feature classes, so point or polygon layers are
				' rejected at validation.
				pInputFCDomain.AddType(esriGeometryType.esriGeometryPolyline)

				pInputFeaturesParam.DataType = New GPFeatureLayerType
				pInputFeaturesParam.Domain = pInputFCDomain
				pInputFeaturesParam.Value = New GPFeatureLayer
				pInputFeaturesParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pInputFeaturesParam.DisplayName = ResourceLoader.GetString(153949)
				pInputFeaturesParam.Name = ResourceLoader.GetString(153976)
				pInputFeaturesParam.Enabled = True
				pInputFeaturesParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				pParamarray.Add(pInputFeaturesParam)

				Dim pOutPointName As IGPParameterEdit3 = New GPParameter
				' Output is a data-element feature class whose schema Validate fills in for
				' parameter index 1.
				pOutPointName.DataType = New DEFeatureClassType
				pOutPointName.Value = New DEFeatureClass
				pOutPointName.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
				pOutPointName.DisplayName = ResourceLoader.GetString(154003)
				pOutPointName.Enabled = True
				pOutPointName.Name = ResourceLoader.GetString(154044)
				pOutPointName.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				pParamarray.Add(pOutPointName)

				Dim pPointType As IGPParameterEdit3 = New GPParameter
				pPointType.DataType = New GPStringType
				pPointType.Value = New GPString
				pPointType.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pPointType.DisplayName = ResourceLoader.GetString(162638)
				pPointType.Enabled = True
				pPointType.Name = ResourceLoader.GetString(162667)
				pPointType.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

				' Three point-type choices. Each code uses the same resource string as both its
				' name and its value, so the text Execute receives matches the strings Validate
				' compares against.
				Dim pCodedValueDomain As IGPCodedValueDomain = New GPCodedValueDomain
				pCodedValueDomain.AddStringCode(ResourceLoader.GetString(54356), ResourceLoader.GetString(54356))
				pCodedValueDomain.AddStringCode(ResourceLoader.GetString(54545), ResourceLoader.GetString(54545))
				pCodedValueDomain.AddStringCode(ResourceLoader.GetString(54558), ResourceLoader.GetString(54558))

				pPointType.Domain = pCodedValueDomain
				pParamarray.Add(pPointType)

				Dim pAddStartEnd As IGPParameterEdit3 = New GPParameter
				pAddStartEnd.DataType = New GPBooleanType
				pAddStartEnd.Value = New GPBoolean
				pAddStartEnd.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pAddStartEnd.DisplayName = ResourceLoader.GetString(162696)
				pAddStartEnd.Enabled = True
				pAddStartEnd.Name = ResourceLoader.GetString(162731)
				' The last five Boolean parameters are optional. An unset GPBoolean still unpacks
				' to a value, so Execute reads each one without a null check.
				pAddStartEnd.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				pParamarray.Add(pAddStartEnd)

				Dim pGenerateLabels As IGPParameterEdit3 = New GPParameter
				pGenerateLabels.DataType = New GPBooleanType
				pGenerateLabels.Value = New GPBoolean
				pGenerateLabels.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pGenerateLabels.DisplayName = ResourceLoader.GetString(163251)
				pGenerateLabels.Enabled = True
				pGenerateLabels.Name = ResourceLoader.GetString(162853)
				pGenerateLabels.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				pParamarray.Add(pGenerateLabels)

				Dim pAddTurning As IGPParameterEdit3 = New GPParameter
				pAddTurning.DataType = New GPBooleanType
				pAddTurning.Value = New GPBoolean
				pAddTurning.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pAddTurning.DisplayName = ResourceLoader.GetString(163338)
				pAddTurning.Enabled = True
				pAddTurning.Name = ResourceLoader.GetString(163383)
				pAddTurning.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				pParamarray.Add(pAddTurning)

				Dim pAddStartEndDirection As IGPParameterEdit3 = New GPParameter
				pAddStartEndDirection.DataType = New GPBooleanType
				pAddStartEndDirection.Value = New GPBoolean
				pAddStartEndDirection.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pAddStartEndDirection.DisplayName = ResourceLoader.GetString(163406)
				pAddStartEndDirection.Enabled = True
				pAddStartEndDirection.Name = ResourceLoader.GetString(163457)
				pAddStartEndDirection.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				pParamarray.Add(pAddStartEndDirection)

				Dim pAddLineOrientation As IGPParameterEdit3 = New GPParameter
				pAddLineOrientation.DataType = New GPBooleanType
				pAddLineOrientation.Value = New GPBoolean
				pAddLineOrientation.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pAddLineOrientation.DisplayName = ResourceLoader.GetString(161237)
				pAddLineOrientation.Enabled = True
				pAddLineOrientation.Name = ResourceLoader.GetString(161258)
				pAddLineOrientation.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				pParamarray.Add(pAddLineOrientation)

				Return pParamarray
			Catch
				Return Nothing
			End Try

		End Get
	End Property

	''' <summary>
	''' Runs the standard internal validation first, so its per-parameter messages come back to the
	''' caller. It then rebuilds the derived output schema for parameter 1 and packs it back into
	''' paramvalues so the dialog shows point geometry with the extra fields.
	''' </summary>
	Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
		Dim pFC As IFeatureClass = Nothing
		Dim pGPMessages As IGPMessages = New GPMessages
		Try
			Call NativeMethods.PrepareValidation()
			' The parameter definitions are cached on the first call; later calls reuse the same
			' array.
			If pParamarray Is Nothing Then pParamarray = ParameterInfo
			pGPMessages = pGPUtil.InternalValidate(pParamarray, paramvalues, updateValues, True, envMgr)

			' Index 7 is the line-orientation option; it decides below whether Z and M are kept on
			' the output.
			Dim pGPParam As IGPParameter = paramvalues.Element(7)
			Dim pGPValue As IGPValue = pGPUtil.UnpackGPValue(pGPParam)

			Dim pGPBoolean As IGPBoolean = pGPValue
			Dim bAddLineOrientation As Boolean = pGPBoolean.Value
			m_sOutputPointFC = pGPUtil.UnpackGPValue(paramvalues.Element(2)).GetAsText()

			' Visits each parameter by position, paired with the message InternalValidate produced
			' for it. Empty values are skipped, so the output schema is only derived once
			' parameter 1 has text.
			For i As Integer = 0 To pParamarray.Count - 1
				Dim pParam As IGPParameter = pParamarray.Element(i)
				Dim pOldGPParam As IGPParameter = paramvalues.Element(i)

				pInValue = pGPUtil.UnpackGPValue(pOldGPParam)
				Dim pMessage As IGPMessage = pGPMessages.GetMessage(i)

				' Check to make sure the value is not empty
				If Not pInValue.IsEmpty = True Then
					If i = 0 Then
						If pGPUtil.Exists(pInValue) = True Then
							' If BatchGP Function
							Dim sInPut As String = pInValue.GetAsText
							If sInPut.Contains(ResourceLoader.GetString(53818)) = True Then
								sInPut = PathNormalizer.Normalize(sInPut)
							End If
						End If
						'>>>>>>>>>>>>>>>>>>>
					ElseIf i = 1 Then
						' Batch-style paths containing the marker string are normalized before the
						' workspace type is read from them.
						Dim sOutputFC As String = pInValue.GetAsText
						If sOutputFC.Contains(ResourceLoader.GetString(53818)) = True Then sOutputFC = PathNormalizer.Normalize(sOutputFC)

						Dim sParent As String = FieldHelper.GetWorkspaceType(sOutputFC)
						' An empty workspace type means the output path names no recognisable
						' parent, so the schema is left as the user set it.
						If sParent <> String.Empty Then
							Dim pPointFC As IDETable
							Dim pPointFCValue As IGPValue
							Dim pQITestParam As IGPParameter = paramvalues.Element(0)
							pPointFCValue = pGPUtil.UnpackGPValue(pQITestParam)
							pPointFC = pGPUtil.DecodeDETable(pPointFCValue)

							' Without a decodable input table there are no fields to copy, so the
							' loop stops and later parameters get no custom checks.
							If pPointFC Is Nothing Then Exit For

							Dim pPointFeatClass As IDEFeatureClass = pPointFC
							Dim pPointFieldsEdit As IFieldsEdit = pPointFC.Fields
							Dim pClone As IClone = pPointFieldsEdit
							' The input's fields are cloned, so the fields added below change only
							' the output schema and leave the input layer's definition untouched.
							Dim pFieldsEdit As IFieldsEdit = pClone.Clone

							Dim pNewFields As IFields = Nothing
							' Three workspace cases: shapefile fields, geodatabase fields (after a
							' long-ID support check), or an error on parameter 1 for any other
							' workspace type; both error branches stop the loop.
							If sParent = ResourceLoader.GetString(62093) Then
								pNewFields = FieldHelper.CreateShapefileFields(pFieldsEdit, Nothing)
							ElseIf sParent = ResourceLoader.GetString(66182) Or sParent = ResourceLoader.GetString(62112) Then
								Dim bSupportsLongIDs As Boolean = True
								' The error is raised only when the support check succeeds and
								' reports no long-ID support; if the check itself fails, fields
								' are still built as for a geodatabase.
								If FieldHelper.CheckLongIdSupport(sOutputFC, bSupportsLongIDs) = True Then
									If bSupportsLongIDs = False Then
										pGPMessages.ReplaceError(i, 2, pParam.DisplayName & ResourceLoader.GetString(155214))
										Exit For
									End If
								End If
								pNewFields = FieldHelper.CreateGeodatabaseFields(pFieldsEdit)
							Else
								pGPMessages.ReplaceError(i, 2, pParam.DisplayName & ResourceLoader.GetString(155366))
								Exit For
							End If
							' When the helper returns Nothing, the cloned input fields are used
							' unchanged.
							If pNewFields IsNot Nothing Then pFieldsEdit = pNewFields

							' Each extra field is added only when no field of that name exists
							' yet, so re-running Validate or starting from an input that already
							' has them never creates duplicates.
							Dim iIndexNo As Long = pFieldsEdit.FindField(ResourceLoader.GetString(8131))
							If iIndexNo = -1 Then
								Dim npField1 As IFieldEdit = New Field
								npField1.Name = ResourceLoader.GetString(8131)
								npField1.Type = esriFieldType.esriFieldTypeDouble
								pFieldsEdit.AddField(npField1)
							End If
							iIndexNo = pFieldsEdit.FindField(ResourceLoader.GetString(8140))
							If iIndexNo = -1 Then
								Dim npField1 As IFieldEdit = New Field
								npField1.Name = ResourceLoader.GetString(8140)
								npField1.Type = esriFieldType.esriFieldTypeDouble
								pFieldsEdit.AddField(npField1)
							End If
							iIndexNo = pFieldsEdit.FindField(ResourceLoader.GetString(64580))
							If iIndexNo = -1 Then
								Dim npField1 As IFieldEdit = New Field
								npField1.Name = ResourceLoader.GetString(64580)
								npField1.Type = esriFieldType.esriFieldTypeInteger
								pFieldsEdit.AddField(npField1)
							End If

							' This double field is added only for the first and third point-type
							' choices; with the second choice it is left out unless the input
							' already has it.
							If m_sOutputPointFC = ResourceLoader.GetString(54356) Or m_sOutputPointFC = ResourceLoader.GetString(54558) Then
								iIndexNo = pFieldsEdit.FindField(ResourceLoader.GetString(83660))
								If iIndexNo = -1 Then
									Dim npField1 As IFieldEdit = New Field
									npField1.Name = ResourceLoader.GetString(83660)
									npField1.Type = esriFieldType.esriFieldTypeDouble
									pFieldsEdit.AddField(npField1)
								End If
							End If
							iIndexNo = pFieldsEdit.FindField(ResourceLoader.GetString(83677))
							If iIndexNo = -1 Then
								Dim npField1 As IFieldEdit = New Field
								npField1.Name = ResourceLoader.GetString(83677)
								npField1.Type = esriFieldType.esriFieldTypeInteger
								pFieldsEdit.AddField(npField1)
							End If

							Dim pClone2 As IClone = pInValue
							' The user's output value is cloned before editing, so the schema
							' changes are packed as a new value and the original parameter value
							' is not edited in place.
							Dim pValue As IGPValue = pClone2.Clone
							Dim pDEFeatureClass As IDEFeatureClass = pValue
							' Z and M are cleared only when the input has them and line
							' orientation is off; with line orientation on, they keep whatever the
							' cloned output value already held.
							If pPointFeatClass.HasZ = True Then
								If bAddLineOrientation = False Then pDEFeatureClass.HasZ = False
							End If
							If pPointFeatClass.HasM = True Then
								If bAddLineOrientation = False Then pDEFeatureClass.HasM = False
							End If
							' The output is always point geometry, whatever the cloned value held.
							pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
							pPointFC = pDEFeatureClass
							pPointFC.Fields = pFieldsEdit
							pValue = pPointFC

							' Writes the derived schema back into the parameter the caller passed,
							' which is how downstream tools and the dialog see the output's
							' fields.
							pGPUtil.PackGPValue(pValue, pOldGPParam)
						End If
						'>>>>>>>>>>>>>>>>>
					ElseIf i = 2 Then
						'>>>>>>>>>>>>>>>>>
					ElseIf i = 3 Then
					ElseIf i = 4 Then
					End If
				End If
			Next i

			Return pGPMessages
		Catch
			' On any exception, the messages gathered so far are kept and one error holding the
			' exception text is appended.
			pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
			Return pGPMessages
		End Try
	End Function

	''' <summary>
	''' Reads the eight parameters in declaration order, unpacking model variables to their values.
	''' It then resolves overwrite, license and option settings before calling the feature class
	''' builder, and reports failure only through message.
	''' </summary>
	Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
		Dim pFC As IFeatureClass = Nothing
		Dim pInFC As IFeatureClass
		Dim sPointType As String = String.Empty
		Dim bSettingSet As Boolean = False
		Try
			Dim pParamarray As IArray = paramvalues
			Dim pGPParam As IGPParameter = pParamarray.Element(0)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then
				pInValue = pGPUtil.UnpackGPValue(pInValue)
			End If

			' Decodes the layer into pInFC, the feature class the builder reads polylines from.
			pGPUtil.DecodeFeatureLayer(pInValue, pInFC, Nothing)

			'>>>>>>>>>>>>>>>>>>
			pGPParam = pParamarray.Element(1)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then pInValue = pGPUtil.UnpackGPValue(pInValue)
			Dim sOutput As String = pInValue.GetAsText
			Dim pEnvironmentMgr As IGeoProcessorSettings = envMgr

			' Overwrite the output if the flag is set, once the checks below have passed
			Dim pOutVal As IGPValue = Nothing
			' An existing output is allowed only when the environment's overwrite flag is on. The
			' delete itself waits until the license check has passed, so a failed check never
			' removes existing data.
			If pGPUtil.Exists(pInValue) = True Then
				If pEnvironmentMgr.OverwriteOutput = True Then
					pOutVal = pInValue
				Else
					message.AddError(2, sOutput & ResourceLoader.GetString(153605))
					Exit Sub
				End If
			End If
			'>>>>>>>>>>>>>>>>>>
			pGPParam = pParamarray.Element(2)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then pInValue = pGPUtil.UnpackGPValue(pInValue)
			sPointType = pInValue.GetAsText
			'>>>>>>>>>>>>>>>>>>>
			pGPParam = pParamarray.Element(3)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then pInValue = pGPUtil.UnpackGPValue(pInValue)
			Dim pGPValue As IGPBoolean = pInValue
			Dim bAddStartEnd As Boolean = pGPValue.Value

			pGPParam = pParamarray.Element(4)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then pInValue = pGPUtil.UnpackGPValue(pInValue)
			pGPValue = pInValue
			Dim bGenerateLabels As Boolean = pGPValue.Value

			pGPParam = pParamarray.Element(5)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then pInValue = pGPUtil.UnpackGPValue(pInValue)
			pGPValue = pInValue
			Dim bAddTurning As Boolean = pGPValue.Value

			pGPParam = pParamarray.Element(6)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then pInValue = pGPUtil.UnpackGPValue(pInValue)
			pGPValue = pInValue
			Dim bAddStartEndDirection As Boolean = pGPValue.Value

			'>>>>>>>>>>>>>>>>>
			Dim ExtraFields As String
			' Chooses one of three extra-field strings: turning plus start/end direction, turning
			' alone, or neither. For example, turning off with direction on gives the third
			' string, so the direction option only counts when turning is also on.
			If bAddTurning = True Then
				If bAddStartEndDirection = True Then
					ExtraFields = ResourceLoader.GetString(54567)
				Else
					ExtraFields = ResourceLoader.GetString(54576)
				End If
			Else
				bAddTurning = False
				ExtraFields = ResourceLoader.GetString(54642)
			End If

			pGPParam = pParamarray.Element(7)
			pInValue = pGPParam.Value
			If TypeOf pInValue Is IGPVariable Then pInValue = pGPUtil.UnpackGPValue(pInValue)
			Dim pGPBoolean As IGPBoolean = pInValue
			Dim bAddLineOrientation As Boolean = pGPBoolean.Value


			' When either check fails, the sub shows a message and exits without adding an error
			' to message, before any output is deleted or created.
			If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
				Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
				Exit Sub
			Else
				If Not KeyTable.ValidateKey(KeyTable.GetLicenseKey()) Then
					Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
					Exit Sub
				End If
			End If


			' pOutVal is set only in the existing-output, overwrite-allowed case above, so the
			' warning and delete happen only then.
			If pOutVal IsNot Nothing Then
				message.AddWarning(sOutput & ResourceLoader.GetString(153542))
				pGPUtil.Delete(pOutVal)
			End If

			' Set up the old Processing Extent
			Dim sExtentMessage As String = ResourceLoader.GetString(155425)
			Dim sNewExtentSetup As String = DisplayName

			' bSettingSet records that this setting was applied, so the Catch block knows whether
			' it has to reset the paired setting.
			DialogHelper.SetEnvironmentSetting(ResourceLoader.GetString(155480), sNewExtentSetup, True)
			bSettingSet = True

			' Does all of the feature creation, passing the point type text and every option
			' through unchanged; Nothing signals failure.
			pFC = FeatureClassBuilder2.CreatePointFeatureClass(pInFC, sOutput, sPointType, bAddTurning, ExtraFields, bAddStartEnd, bGenerateLabels, bAddLineOrientation)

			' On failure, an error naming the tool is added and both environment settings are
			' changed before returning, the same pair the success branch resets.
			If pFC Is Nothing Then
				message.AddError(2, ResourceLoader.GetString(153836) & sNewExtentSetup & sExtentMessage)

				DialogHelper.SetEnvironmentSetting(ResourceLoader.GetString(54021), sNewExtentSetup, True)
				DialogHelper.SetEnvironmentSetting(ResourceLoader.GetString(54036), "", False)

				Return
			Else
				' resets the original settings
				DialogHelper.SetEnvironmentSetting(ResourceLoader.GetString(54127), sNewExtentSetup, True)
				DialogHelper.SetEnvironmentSetting(ResourceLoader.GetString(54036), "", False)
			End If


		Catch
			' Any exception is reported as an error with its description, and the paired
			' environment setting is reset only if it had been applied.
			message.AddError(2, ResourceLoader.GetString(163486) & Err.Description)
			If bSettingSet Then DialogHelper.SetEnvironmentSetting(ResourceLoader.GetString(54036), "", False)
		End Try
	End Sub

End Class
End Namespace
