' Defines a geoprocessing tool that splits the polylines of one feature layer with the features of
' a second layer and writes the pieces to a new feature class, optionally within a distance and
' with per-field rules for the output attributes. ParameterInfo fixes five parameters by index:
' polyline layer, cut layer, output feature class, optional distance, and an optional three-column
' value table of field, operator and source field. Validate and Execute both address parameters by
' those indexes, so the order in ParameterInfo must not change. Validate runs the framework's
' checks, then checks spatial references, derives the output schema and normalizes the value-table
' rows. Execute turns those rows into a field-to-operator map and a set of source fields, handles
' overwrite, and passes everything to FeatureClassBuilder.SplitPolylinesWithFeatures while a wait
' status is shown.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANSplitPolylinesWithFeatureClass
	Implements IGPFunction
	Implements IGPToolBackground

	''' <summary>
	''' Scratch slot for the unpacked value of whichever parameter is being handled; both Validate
	''' and Execute overwrite it on every step, so its content has no meaning between calls.
	''' </summary>
	Private m_BackGroundExec As IGPValue

	''' <summary>
	''' Parameter definitions, built from ParameterInfo on the first Validate call and reused after
	''' that as the reference the user's values are checked against.
	''' </summary>
	Private m_paramvalues As IArray

	''' <summary>
	''' One shared utility instance used for all unpack, decode, pack, exists and delete calls in
	''' this class.
	''' </summary>
	Private m_gputils As IGPUtilities = New GPUtilitiesClass()

	Public Sub New()
	End Sub

	' Property to indicate that BackGround execution is Possible for this function.
	Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
		Get
			' The setter below discards its value, so background support is decided only by this
			' call.
			Return NativeMethods.IsBackgroundEnabled()
		End Get
		Set(ByVal value As Boolean)
		End Set
	End Property

	'Property readonly, which will specify the DisplayName of tool
	Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
		Get
			Return ResourceLoader.GetString(19590)
		End Get
	End Property

	'Property readonly, which will specify the full name of the tool
	Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
		Get
			Return CType(NameFactory.CreateFunctionName(45), IName)
		End Get
	End Property

	' Help Context
	Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
		Get
			Return 1126
		End Get
	End Property


	' Help File
	Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
		Get
			' Plain concatenation: any path separator between the directory and the file name must
			' come from one of the two strings.
			Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
		End Get
	End Property


	' Tool is localized if MetadataFile is set.
	Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
		Get
			Return ResourceLoader.GetString(188478)
		End Get
	End Property

	'Name of the tool
	Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
		Get
			Return ResourceLoader.GetString(3457)
		End Get
	End Property

	Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
		Get
			' With Nothing here, no custom dialog class is named for the tool.
			Return Nothing
		End Get
	End Property


	Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
		' no renderer
		Return Nothing
	End Function


	Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
		' Licensing is decided entirely by KeyTable; Execute checks feature enablement again
		' before running.
		Return KeyTable.HasExtensionLicense()
	End Function

	' Internal structure of the function
	Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
		Get
			' This UID becomes the ControlCLSID of the value-table parameter at the end, so it
			' must stay alive until then.
			Dim aUID As UID = New UIDClass
			' Any exception while building the definitions makes the property return Nothing
			' rather than a partial array.
			Try
				aUID.Value = ResourceLoader.GetString(158667)
				Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array()
				Dim InputParam As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
				Dim polylineLayerdomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
				' Only polyline layers are accepted for the first parameter; the cut layer below
				' has no geometry domain.
				polylineLayerdomain.AddType(esriGeometryType.esriGeometryPolyline)
				InputParam.DataType = New GPFeatureLayerTypeClass()
				InputParam.Domain = polylineLayerdomain
				InputParam.Value = New GPFeatureLayerClass()
				InputParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				InputParam.DisplayName = ResourceLoader.GetString(153949)
				' This name is reused as the dependency of the value-table parameter, so the two
				' must stay identical.
				InputParam.Name = ResourceLoader.GetString(153976)
				InputParam.Enabled = True
				InputParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

				parameters.Add(InputParam)

				' Second parameter, the cut features; any geometry type is allowed here, and
				' Validate and Execute treat point layers specially when no distance is given.
				InputParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
				InputParam.DataType = New GPFeatureLayerTypeClass()
				InputParam.Value = New GPFeatureLayerClass()
				InputParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				InputParam.DisplayName = ResourceLoader.GetString(188557)
				InputParam.Enabled = True
				InputParam.Name = ResourceLoader.GetString(188584)
				InputParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

				parameters.Add(InputParam)


				InputParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
				' Output parameter; Validate fills in its shape type and fields so the schema is
				' known before the tool runs.
				InputParam.DataType = New DEFeatureClassTypeClass()
				InputParam.Value = New DEFeatureClassClass()
				InputParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
				InputParam.DisplayName = ResourceLoader.GetString(154003)
				InputParam.Name = ResourceLoader.GetString(154044)
				InputParam.Enabled = True
				InputParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

				parameters.Add(InputParam)

				InputParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
				' Optional distance; Execute reads an empty value as 0.0 unless the cut features
				' are points.
				InputParam.DataType = New GPDoubleTypeClass()
				InputParam.Value = New GPDoubleClass()
				InputParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				InputParam.DisplayName = ResourceLoader.GetString(179189)
				InputParam.Enabled = True
				InputParam.Name = ResourceLoader.GetString(156183)
				InputParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

				parameters.Add(InputParam)

				InputParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()

				Dim longUID As UID = New UIDClass
				' The same UID is passed for each of the three value-table columns below.
				longUID.Value = ResourceLoader.GetString(152444)

				'Create domains for fieldTypeDataType
				Dim PolyLinesComparisionOperatorsDomain1 As IGPCodedValueDomain = New GPCodedValueDomainClass()
				' Five operators, each with identical code and display text. Validate allows four
				' of them per row, depending on field type: numeric fields take 54756, 60646,
				' 186611 and 115611, other fields take 54756, 60667, 186611 and 115611. Operators
				' 186611 and 115611 also need a source field in the third column.
				PolyLinesComparisionOperatorsDomain1.AddStringCode(ResourceLoader.GetString(54756), ResourceLoader.GetString(54756))
				PolyLinesComparisionOperatorsDomain1.AddStringCode(ResourceLoader.GetString(60667), ResourceLoader.GetString(60667))
				PolyLinesComparisionOperatorsDomain1.AddStringCode(ResourceLoader.GetString(60646), ResourceLoader.GetString(60646))
				PolyLinesComparisionOperatorsDomain1.AddStringCode(ResourceLoader.GetString(186611), ResourceLoader.GetString(186611))
				PolyLinesComparisionOperatorsDomain1.AddStringCode(ResourceLoader.GetString(115611), ResourceLoader.GetString(115611))


				'Create domains for fieldValue
				Dim PolyLinesAnyFieldDomain As IGPFieldDomain = New GPFieldDomainClass()
				PolyLinesAnyFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
				PolyLinesAnyFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
				PolyLinesAnyFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
				PolyLinesAnyFieldDomain.AddType(esriFieldType.esriFieldTypeString)
				PolyLinesAnyFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
				PolyLinesAnyFieldDomain.AddType(esriFieldType.esriFieldTypeString)

				Dim PolyLinesNumericFieldDomain As IGPFieldDomain = New GPFieldDomainClass()
				PolyLinesNumericFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
				PolyLinesNumericFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
				PolyLinesNumericFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
				PolyLinesNumericFieldDomain.AddType(esriFieldType.esriFieldTypeString)
				PolyLinesNumericFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)

				'Create and add composite domains
				Dim PolyLinesCompDomain As IGPCompositeDomain = New GPCompositeDomainClass()
				' The three sub-domains are added in the same order as the three value-table
				' columns defined below: field, operator, second field.
				PolyLinesCompDomain.AddDomain(PolyLinesAnyFieldDomain)
				PolyLinesCompDomain.AddDomain(PolyLinesComparisionOperatorsDomain1)
				PolyLinesCompDomain.AddDomain(PolyLinesNumericFieldDomain)

				' Column layout of the value table: a field, an operator string and a second
				' field, each with width 10.
				Dim valueTableFieldtypes As IGPValueTableType = New GPValueTableTypeClass()

				Dim fieldTypeDataType As IGPDataType = New FieldTypeClass()
				valueTableFieldtypes.AddDataType(fieldTypeDataType, ResourceLoader.GetString(75831), 10, longUID)
				Dim strTypeDataType As IGPDataType = New GPStringTypeClass()
				valueTableFieldtypes.AddDataType(strTypeDataType, ResourceLoader.GetString(158744), 10, longUID)
				Dim fieldTypeDataType1 As IGPDataType = New FieldTypeClass()
				valueTableFieldtypes.AddDataType(fieldTypeDataType1, ResourceLoader.GetString(186644), 10, longUID)


				InputParam.DataType = valueTableFieldtypes
				' The initial value is an empty table with the same three column types, so it
				' matches the declared data type.
				Dim FieldValueForSplit As IGPValueTable = New GPValueTableClass()
				FieldValueForSplit.AddDataType(fieldTypeDataType)
				FieldValueForSplit.AddDataType(strTypeDataType)
				FieldValueForSplit.AddDataType(fieldTypeDataType1)


				InputParam.Value = FieldValueForSplit
				InputParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				InputParam.DisplayName = ResourceLoader.GetString(158767)
				InputParam.Enabled = True
				' Ties the field columns to the polyline layer, so the fields offered come from
				' the first parameter.
				InputParam.AddDependency(ResourceLoader.GetString(153976))
				InputParam.Name = ResourceLoader.GetString(158812)
				InputParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				InputParam.ControlCLSID = aUID
				InputParam.Domain = PolyLinesCompDomain
				parameters.Add(InputParam)

				Return parameters
			Catch
				Return Nothing
			End Try

		End Get
	End Property

	''' <summary>
	''' Returns one message per parameter, indexed like the parameters. Checks run in index order,
	''' and some steps depend on earlier ones: the cut-layer check needs the input class decoded at
	''' index 0, and the empty-distance check needs FlagPoint set at index 1.
	''' </summary>
	Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
		Dim FlagPoint As Boolean
		Dim idx As Integer
		Dim midx As Integer
		Dim outputresult As String
		Dim cloneObj As IClone
		Dim deTable As IDETable
		Dim ainput As IField
		Dim InputFClass As IFeatureClass = Nothing
		Dim polylineFieldsEdit, m_tfields As IFieldsEdit
		Dim m_Execvalue As IGPValue
		Dim pDEFClass As IDEFeatureClass
		Dim m_tPout As IGPValue
		Dim m_errMsg As IGPMessage
		Dim pgpmsgCollection As IGPMessages
		Dim m_tout As IGPValue
		Dim ptfield As IField
		Dim myparam, m_GPvalue, ae_Execvalue, asb_Execvalue As IGPParameter
		Dim OutputFClass As IFeatureClass = Nothing
		pgpmsgCollection = New GPMessagesClass()
		Dim ValueTable As IGPValueTable
		Dim fieldName, cfldType As String

		Try
			NativeMethods.Initialize()
			Dim inputPath, cutPath As String
			Dim pGeoDataset As IGeoDataset
			Dim InputFSP, outFSP As ISpatialReference
			Dim m_tfld As IFieldEdit
			Dim fieldCollnOnoutput As IFields
			Dim TempOutputFeatureClass As IDEFeatureClass
			Dim isValid As Boolean
			Dim ifieldIdx As Integer
			Dim m_tGPstring As IGPString
			Dim invalue3, invalue2 As IGPValue
			Dim m_inputfieldvalue, m_inputFld As String
			Dim WorkOutputFClass As IGPValue

			If m_paramvalues Is Nothing Then m_paramvalues = ParameterInfo
			' The framework's own validation fills one message slot per parameter; every later
			' ReplaceError or ReplaceMessage targets slot ip so that it lands on the right
			' parameter.
			pgpmsgCollection = m_gputils.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

			For ip As Integer = 0 To m_paramvalues.Count - 1

				myparam = m_paramvalues.Element(ip)
				m_GPvalue = paramvalues.Element(ip)

				' Unpacking resolves variables to their underlying values before any test below.
				m_BackGroundExec = m_gputils.UnpackGPValue(m_GPvalue)


				m_errMsg = pgpmsgCollection.GetMessage(ip)

				' Empty parameters skip all checks in this branch; the only check run on an empty
				' value is the point-layer distance test for index 3 further down.
				If Not m_BackGroundExec.IsEmpty() Then
					If ip = 0 Then
						' check whether the layer is valid and exists

						If m_gputils.Exists(m_BackGroundExec) Then

							inputPath = m_BackGroundExec.GetAsText()

							' When the text contains the marker string from resource 53818,
							' PathNormalizer resolves it before the path is used.
							If inputPath.Contains(ResourceLoader.GetString(53818)) Then
								inputPath = PathNormalizer.GetVariableValue(inputPath)
							End If

							' InputFClass is read again at index 1; if this parameter is empty or
							' missing, it stays Nothing and the spatial-reference test there is
							' skipped.
							m_gputils.DecodeFeatureLayer(m_BackGroundExec, InputFClass, Nothing)


						End If

					ElseIf ip = 1 Then
						If m_gputils.Exists(m_BackGroundExec) Then


							cutPath = m_BackGroundExec.GetAsText()

							If cutPath.Contains(ResourceLoader.GetString(53818)) Then
								cutPath = PathNormalizer.GetVariableValue(cutPath)
							End If
							' Decodes the cut layer; the variable name OutputFClass here holds the
							' cut features, not the tool output.
							m_gputils.DecodeFeatureLayer(m_BackGroundExec, OutputFClass, Nothing)

							' Verify that the input and cut features use the same spatial reference.
							If InputFClass IsNot Nothing Then
								pGeoDataset = CType(InputFClass, IGeoDataset)
								InputFSP = pGeoDataset.SpatialReference
								pGeoDataset = CType(OutputFClass, IGeoDataset)
								outFSP = pGeoDataset.SpatialReference
								' A mismatch puts an error (severity 2) on the cut parameter, but
								' the loop goes on to check the rest.
								If Not NativeMethods.EqualSpatialReference(InputFSP, outFSP) Then
									pgpmsgCollection.ReplaceError(ip, 2, ResourceLoader.GetString(153277))

								End If
								' FlagPoint records whether the cut features are points; it is set
								' only when the input class was decoded, otherwise it stays False.
								If OutputFClass.ShapeType = esriGeometryType.esriGeometryPoint Then

									FlagPoint = True
								Else

									FlagPoint = False

								End If

							End If


						End If
					ElseIf ip = 2 Then
						outputresult = m_BackGroundExec.GetAsText()


						If outputresult.Contains(ResourceLoader.GetString(53818)) Then
							outputresult = PathNormalizer.GetVariableValue(outputresult)
						End If
						' The workspace kind of the output path picks how the join field is added;
						' an empty result skips schema work entirely.
						cfldType = FieldHelper.GetWorkspaceType(outputresult)


						If cfldType <> String.Empty Then

							' Get the polyline feature class
							ae_Execvalue = paramvalues.Element(0)
							m_tPout = m_gputils.UnpackGPValue(ae_Execvalue)
							deTable = m_gputils.DecodeDETable(m_tPout)
							' Exit For ends the whole parameter loop, so indexes 3 and 4 go
							' unchecked on this pass.
							If deTable Is Nothing Then Exit For
							pDEFClass = deTable
							polylineFieldsEdit = deTable.Fields
							cloneObj = polylineFieldsEdit
							' The fields are cloned so that adding fields below never alters the
							' input layer's own field collection.
							m_tfields = cloneObj.Clone()
							fieldCollnOnoutput = Nothing
							' Three workspace kinds are accepted: the first uses
							' AddOutputJoinField, the other two must pass the name check and use
							' AddJoinFieldEx, and any other kind is an error.
							If cfldType = ResourceLoader.GetString(62093) Then

								fieldCollnOnoutput = FieldHelper.AddOutputJoinField(CType(m_tfields, IFields), Nothing)

							ElseIf cfldType = ResourceLoader.GetString(66182) Or cfldType = ResourceLoader.GetString(62112) Then
								isValid = True
								' isValid starts True, so only an explicit False from the helper
								' produces the name error.
								If FieldHelper.IsOutputFcnameValid(outputresult, isValid) Then
									If Not isValid Then
										pgpmsgCollection.ReplaceError(ip, 2, myparam.DisplayName & ResourceLoader.GetString(155214))

										Exit For
									End If
								End If

								fieldCollnOnoutput = FieldHelper.AddJoinFieldEx(CType(m_tfields, IFields))

							Else

								pgpmsgCollection.ReplaceError(ip, 2, myparam.DisplayName & ResourceLoader.GetString(155366))
								Exit For
							End If
							' If the helper returns Nothing, the cloned input fields are kept
							' unchanged.
							If Not (fieldCollnOnoutput Is Nothing) Then
								m_tfields = CType(fieldCollnOnoutput, IFieldsEdit)
							End If

							' Adds the integer field from resource 64580 only when it is absent,
							' so repeated validations do not add it twice.
							idx = m_tfields.FindField(ResourceLoader.GetString(64580))
							If idx = -1 Then
								m_tfld = New FieldClass()
								m_tfld.Name = ResourceLoader.GetString(64580)
								m_tfld.Type = esriFieldType.esriFieldTypeInteger
								m_tfields.AddField(m_tfld)
							End If

							' The output value is cloned, given the input's shape type and the
							' derived fields, and packed back into the parameter, so later tools
							' can see the output schema before the run.
							cloneObj = m_BackGroundExec
							WorkOutputFClass = cloneObj.Clone()
							TempOutputFeatureClass = WorkOutputFClass
							TempOutputFeatureClass.ShapeType = pDEFClass.ShapeType
							deTable = TempOutputFeatureClass
							deTable.Fields = m_tfields
							WorkOutputFClass = deTable
							m_gputils.PackGPValue(WorkOutputFClass, m_GPvalue)

						End If

					ElseIf ip = 3 Then
						' Zero is allowed and only negative values are rejected; text that CDbl
						' cannot convert throws and ends in the general error at the Catch.
						If CDbl(m_BackGroundExec.GetAsText()) < 0 Then
							pgpmsgCollection.ReplaceError(ip, 2, myparam.DisplayName & ResourceLoader.GetString(153445))

						End If
					ElseIf ip = 4 Then

						' The rows are checked against the fields of the polyline layer (parameter
						' 0).
						ae_Execvalue = paramvalues.Element(0)
						asb_Execvalue = paramvalues.Element(1)

						' there are two different types of inputs
						' 1) feature layer
						' 2) DataElement table as input
						m_tPout = m_gputils.UnpackGPValue(ae_Execvalue)
						m_tout = m_gputils.UnpackGPValue(asb_Execvalue)
						outputresult = m_tout.GetAsText()
						If outputresult.Contains(ResourceLoader.GetString(53818)) Then
							outputresult = PathNormalizer.GetVariableValue(outputresult)
						End If
						cfldType = FieldHelper.GetWorkspaceType(outputresult)
						deTable = m_gputils.DecodeDETable(m_tPout)
						If deTable Is Nothing Then Exit For
						pDEFClass = deTable
						polylineFieldsEdit = deTable.Fields
						cloneObj = polylineFieldsEdit
						' A cloned field list is used for lookups, so the input's fields are never
						' edited here.
						m_tfields = cloneObj.Clone()

						'Check the field-string pairs
						ValueTable = m_BackGroundExec

						m_inputFld = String.Empty
						m_inputfieldvalue = String.Empty


						' Every RemoveRecord below is followed by Exit For because removing a
						' record shifts the rows after it, so at most one bad row is dropped per
						' pass. For example, with rows A (valid), B (missing field) and C (missing
						' field), one pass removes B and stops; C is removed on the next
						' validation.
						For midx = 0 To ValueTable.RecordCount - 1
							m_Execvalue = ValueTable.GetValue(midx, 0)
							If Not (m_Execvalue.IsEmpty()) Then

								fieldName = m_Execvalue.GetAsText()

								'Does the field exist
								idx = m_tfields.FindField(fieldName)

								If idx <> -1 Then

									ainput = m_tfields.Field(idx)
									' Geometry fields are removed; every other field type goes on
									' to the editable and operator checks.
									If ainput.Type <> esriFieldType.esriFieldTypeGeometry Then

										' Non-editable fields cannot receive output values, so
										' their rows are dropped.
										If Not ainput.Editable Then
											'remove the record from the table
											ValueTable.RemoveRecord(midx)
											Exit For

										End If
										'get the operator value
										invalue2 = ValueTable.GetValue(midx, 1)

										m_tGPstring = New GPStringClass
										' An empty operator is set to the default (54756), and the
										' parameter's message is cleared.
										If invalue2.IsEmpty() Then
											m_tGPstring.Value = ResourceLoader.GetString(54756)
											ValueTable.SetValue(midx, 1, m_tGPstring)
											pgpmsgCollection.ReplaceMessage(ip, "")
										Else
											m_inputFld = invalue2.GetAsText()
											' esriFieldType orders SmallInteger (0), Integer (1),
											' Single (2) and Double (3) before String (4), so this
											' test selects the numeric fields; for example,
											' Integer gives 1 <= 3, while String gives 4 > 3.
											If ainput.Type <= esriFieldType.esriFieldTypeDouble Then
												' An operator outside the numeric set is replaced by
												' the default rather than reported as an error.
												If m_inputFld <> ResourceLoader.GetString(54756) And m_inputFld <> ResourceLoader.GetString(60646) And m_inputFld <> ResourceLoader.GetString(186611) And m_inputFld <> ResourceLoader.GetString(115611) Then

													m_tGPstring.Value = ResourceLoader.GetString(54756)
													ValueTable.SetValue(midx, 1, m_tGPstring)
													pgpmsgCollection.ReplaceMessage(ip, "")
												Else
													' The two paired operators need a third-column
													' source field that exists in the input and is
													' numeric.
													If m_inputFld = ResourceLoader.GetString(186611) Or m_inputFld = ResourceLoader.GetString(115611) Then
														' validate the second field
														invalue3 = ValueTable.GetValue(midx, 2)
														m_inputfieldvalue = invalue3.GetAsText()

														ifieldIdx = m_tfields.FindField(m_inputfieldvalue)
														If ifieldIdx = -1 Then
															'source field must exist
															pgpmsgCollection.ReplaceError(ip, 2, ResourceLoader.GetString(186669))
															Exit For
														End If
														ptfield = m_tfields.Field(ifieldIdx)

														' For example, a String source field (4) is greater
														' than Double (3) and is rejected.
														If ptfield.Type > esriFieldType.esriFieldTypeDouble Then
															pgpmsgCollection.ReplaceError(ip, 2, ResourceLoader.GetString(186714))
															Exit For
														End If
														pgpmsgCollection.ReplaceMessage(ip, "")
													Else
														'clear the second drop down

														m_tGPstring.Value = ""
														' Writing an empty string clears a source field left
														' over from an earlier paired operator.
														ValueTable.SetValue(midx, 2, m_tGPstring)
													End If
												End If
											Else
												' Same logic for non-numeric fields, except that the
												' allowed set has 60667 in place of 60646.
												If m_inputFld <> ResourceLoader.GetString(54756) And m_inputFld <> ResourceLoader.GetString(60667) And m_inputFld <> ResourceLoader.GetString(186611) And m_inputFld <> ResourceLoader.GetString(115611) Then

													m_tGPstring.Value = ResourceLoader.GetString(54756)
													ValueTable.SetValue(midx, 1, m_tGPstring)
													pgpmsgCollection.ReplaceMessage(ip, "")
												Else
													If m_inputFld = ResourceLoader.GetString(186611) Or m_inputFld = ResourceLoader.GetString(115611) Then
														' validate the second field
														invalue3 = ValueTable.GetValue(midx, 2)
														m_inputfieldvalue = invalue3.GetAsText()

														ifieldIdx = m_tfields.FindField(m_inputfieldvalue)
														If ifieldIdx = -1 Then
															'source field must exist
															pgpmsgCollection.ReplaceError(ip, 2, ResourceLoader.GetString(186669))
															Exit For
														End If
														ptfield = m_tfields.Field(ifieldIdx)

														If ptfield.Type > esriFieldType.esriFieldTypeDouble Then
															pgpmsgCollection.ReplaceError(ip, 2, ResourceLoader.GetString(186714))
															Exit For
														End If
														pgpmsgCollection.ReplaceMessage(ip, "")
													Else
														' clear the second drop down

														m_tGPstring.Value = ""
														ValueTable.SetValue(midx, 2, m_tGPstring)
													End If

												End If
											End If

										End If
									Else 'unsupported fields

										'remove the record from the table
										ValueTable.RemoveRecord(midx)
										Exit For


									End If

								Else

									'does not exist 
									'remove the record from the table
									ValueTable.RemoveRecord(midx)
									Exit For

								End If

							End If
						Next
					End If
				ElseIf ip = 3 Then
					' An empty distance is an error only when the cut layer is points; Execute
					' makes the same check again before splitting.
					If FlagPoint Then
						pgpmsgCollection.ReplaceError(ip, 2, myparam.DisplayName & ResourceLoader.GetString(188611))

					End If
				End If

			Next

			Return pgpmsgCollection
		Catch
			' Any exception adds one general error built from Err.Description; messages already
			' set earlier stay in the collection.
			pgpmsgCollection.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
			Return pgpmsgCollection
		End Try


	End Function


	''' <summary>
	''' Reads the five parameters by the same indexes as ParameterInfo and unpacks variables before
	''' decoding. It builds the field maps, handles overwrite, runs the split and reports the result
	''' through messages and the wait status. Errors are added to message, not raised.
	''' </summary>
	Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
		Dim DistanceValue As Double
		Dim polyLineFeatureClass As IFeatureClass = Nothing
		Dim OutputLayer As IFeatureClass
		Dim myptelem As IGPParameter
		Dim cutFeatureClass As IFeatureClass = Nothing
		Dim bStatusShown As Boolean = False

		Try

			' The values of this run are read from a local array, so later calls still see the
			' parameter definitions.
			Dim m_paramvalues As IArray = paramvalues
			'Get the first parameter: the input polylines
			myptelem = m_paramvalues.Element(0)  'Address paramter by index starting at zero
			m_BackGroundExec = myptelem.Value
			Dim typeNameVal As String
			Dim fldpairs As Dictionary(Of String, String)
			Dim outputFieldExitsIdx As Integer
			Dim fld2 As IField
			Dim flds As IFields
			Dim outputFieldValue, joinFielValue, id As IGPValue
			Dim fldOutputExists As IField
			Dim newgpvaltable As IGPValueTable
			Dim tmpoverride As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings
			Dim toOpName, operatorString, newoutputFld, joinfieldvalue, strCmpOperator As String
			Dim specificOutputFields As Dictionary(Of String, String)
			Dim licenseShown As Boolean
			Dim domImg As String
			Dim domainUpdate As Boolean
			Dim strCmdBarId As String
			Dim strMessage As String

			' Values can arrive as variables, so each parameter is unpacked before use, the same
			' way for every index below.
			If TypeOf m_BackGroundExec Is IGPVariable Then m_BackGroundExec = m_gputils.UnpackGPValue(m_BackGroundExec)
			m_gputils.DecodeFeatureLayer(m_BackGroundExec, polyLineFeatureClass, Nothing)


			myptelem = m_paramvalues.Element(1)  'Address paramter by index starting at zero
			m_BackGroundExec = myptelem.Value
			If TypeOf m_BackGroundExec Is IGPVariable Then m_BackGroundExec = m_gputils.UnpackGPValue(m_BackGroundExec)
			m_gputils.DecodeFeatureLayer(m_BackGroundExec, cutFeatureClass, Nothing)


			myptelem = m_paramvalues.Element(2)  'Address paramter by index starting at zero
			m_BackGroundExec = myptelem.Value
			If TypeOf m_BackGroundExec Is IGPVariable Then m_BackGroundExec = m_gputils.UnpackGPValue(m_BackGroundExec)
			' The output path text is used both in messages and as the target passed to the split.
			typeNameVal = m_BackGroundExec.GetAsText()

			' The environment manager is read through IGeoProcessorSettings only to get
			' OverwriteOutput.
			tmpoverride = envMgr

			' With overwrite enabled, an existing output is deleted before the split, once the
			' checks below have passed. Otherwise an error is added and the run stops.
			Dim pOutVal As IGPValue = Nothing
			If m_gputils.Exists(m_BackGroundExec) Then
				If tmpoverride.OverwriteOutput Then
					pOutVal = m_BackGroundExec
				Else
					' Stops before any data is read or deleted.
					message.AddError(2, typeNameVal & ResourceLoader.GetString(153605))
					Exit Sub
				End If

			End If

			myptelem = m_paramvalues.Element(3)  'Address paramter by index starting at zero
			m_BackGroundExec = myptelem.Value

			If TypeOf m_BackGroundExec Is IGPVariable Then m_BackGroundExec = m_gputils.UnpackGPValue(m_BackGroundExec)

			' Blank distance: with point cut features this is an error (60739) and the run ends;
			' otherwise 0.0 is used. For example, cut lines with a blank distance run with 0.0.
			If Len(m_BackGroundExec.GetAsText()) = 0 Then
				If cutFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
					message.AddError(2, ResourceLoader.GetString(60739))
					Return
				Else
					DistanceValue = 0.0
				End If

			Else
				DistanceValue = CDbl(m_BackGroundExec.GetAsText())
			End If

			' Every editable input field starts mapped to the default operator (54756); the rows
			' below only change these entries.
			specificOutputFields = New Dictionary(Of String, String)
			flds = polyLineFeatureClass.Fields
			For index As Integer = 0 To flds.FieldCount - 1
				fld2 = flds.Field(index)
				If fld2.Editable Then
					specificOutputFields.Add(fld2.Name, ResourceLoader.GetString(54756))
				End If
			Next

			myptelem = m_paramvalues.Element(4)  'Address paramter by index starting at zero
			m_BackGroundExec = myptelem.Value
			If TypeOf m_BackGroundExec Is IGPVariable Then m_BackGroundExec = m_gputils.UnpackGPValue(m_BackGroundExec)

			fldpairs = New Dictionary(Of String, String)
			joinfieldvalue = String.Empty
			newgpvaltable = m_BackGroundExec

			' Rows with an empty field or an empty operator are skipped and keep the default.
			For i As Integer = 0 To newgpvaltable.RecordCount - 1
				outputFieldValue = newgpvaltable.GetValue(i, 0)
				If Not outputFieldValue.IsEmpty() Then
					newoutputFld = outputFieldValue.GetAsText()
					id = newgpvaltable.GetValue(i, 1)
					If Not id.IsEmpty() Then
						strCmpOperator = id.GetAsText()

						' Paired operators store "operator + separator (63065) + source field
						' name" as the target's value and record the source field in fldpairs.
						If strCmpOperator = ResourceLoader.GetString(186611) Or strCmpOperator = ResourceLoader.GetString(115611) Then
							'get the third parameter
							joinFielValue = newgpvaltable.GetValue(i, 2)
							If Not joinFielValue.IsEmpty() Then
								joinfieldvalue = joinFielValue.GetAsText()
								'Does the field exist in the input features
								outputFieldExitsIdx = polyLineFeatureClass.FindField(joinfieldvalue)
								If outputFieldExitsIdx <> -1 Then
									fldOutputExists = polyLineFeatureClass.Fields.Field(outputFieldExitsIdx)
									' The field's own Name is stored rather than the text typed in
									' the row.
									joinfieldvalue = fldOutputExists.Name
									' A row is skipped when its target field was already recorded
									' as a source field. For example, after row (X, paired, Y)
									' records Y, a later row (Y, paired, Z) makes no change.
									If Not fldpairs.ContainsKey(newoutputFld) Then
										strCmpOperator = strCmpOperator & ResourceLoader.GetString(63065) & joinfieldvalue
										If specificOutputFields.ContainsKey(newoutputFld) Then
											specificOutputFields(newoutputFld) = strCmpOperator
											' The source field is recorded in fldpairs and removed
											' from the output list so it is not carried over as a
											' field of its own. Two rows may name the same source
											' field; it is recorded once.
											fldpairs(joinfieldvalue) = ResourceLoader.GetString(118570)
											' remove the pair name from the collection
											If specificOutputFields.ContainsKey(joinfieldvalue) Then
												Dim bremove As Boolean = specificOutputFields.Remove(joinfieldvalue)
											End If

										End If
									End If

								Else
									'update appropriately
									specificOutputFields(newoutputFld) = ResourceLoader.GetString(58231)

								End If
							End If

						Else
							' Other operators only overwrite fields already in the map, so names
							' of non-editable or unknown fields are ignored.
							If specificOutputFields.ContainsKey(newoutputFld) Then
								specificOutputFields(newoutputFld) = strCmpOperator
							End If
						End If

					End If
				End If

			Next

			' When the weighted sum of these three LookupTables entries is not 10, a message is
			' shown and the run returns without adding anything to the messages.
			If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
				licenseShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
				Return
			End If

			If Not KeyTable.IsFeatureEnabled(KeyTable.GetFeatureKey()) Then
				NativeMethods.ShowMessage(ResourceLoader.GetString(148))
				Return
			End If

			' The existing output is deleted only here, after every check has passed, and a
			' warning is added first.
			If pOutVal IsNot Nothing Then
				message.AddWarning(typeNameVal & ResourceLoader.GetString(153542))
				m_gputils.Delete(pOutVal)
			End If

			operatorString = ResourceLoader.GetString(155425)

			toOpName = DisplayName
			domImg = ResourceLoader.GetString(155480)
			domainUpdate = True
			' The wait status is shown before the split; bStatusShown lets the Catch reset it if
			' the split throws.
			DialogHelper.UpdateWaitOperatorStatus(domImg, toOpName, domainUpdate)
			bStatusShown = True
			' The builder gets the input and cut classes, the output path, the distance, the
			' field-to-operator map and the set of source fields; a Nothing result is treated as
			' failure.
			OutputLayer = FeatureClassBuilder.SplitPolylinesWithFeatures(polyLineFeatureClass, cutFeatureClass, typeNameVal, DistanceValue, specificOutputFields, fldpairs)

			If OutputLayer Is Nothing Then

				' Failure path: an error is added, the status shows resource 54021, and then the
				' bar is reset with resource 54036 and an empty message.
				message.AddError(2, ResourceLoader.GetString(153836) & toOpName & operatorString)

				domImg = ResourceLoader.GetString(54021)
				Dim statusUpdated As Boolean = DialogHelper.UpdateWaitOperatorStatus(domImg, toOpName, True)
				strCmdBarId = ResourceLoader.GetString(54036)
				strMessage = ""
				domainUpdate = False

				DialogHelper.UpdateWaitOperatorStatus(strCmdBarId, strMessage, domainUpdate)
				Exit Sub
			Else
				' Success path: the same reset as on failure, but after showing resource 54127.
				domImg = ResourceLoader.GetString(54127)
				domainUpdate = True
				DialogHelper.UpdateWaitOperatorStatus(domImg, toOpName, domainUpdate)
				strCmdBarId = ResourceLoader.GetString(54036)
				strMessage = ""
				domainUpdate = False
				DialogHelper.UpdateWaitOperatorStatus(strCmdBarId, strMessage, domainUpdate)

			End If

		Catch
			message.AddError(2, ResourceLoader.GetString(158571) & Err.Description)
			' The status is reset only if it was shown, so exceptions raised before the split
			' leave the status bar untouched.
			If bStatusShown Then DialogHelper.UpdateWaitOperatorStatus(ResourceLoader.GetString(54036), "", False)
		End Try

	End Sub

End Class
End Namespace
