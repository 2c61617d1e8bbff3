' Defines a geoprocessing tool that buffers polyline features into a polygon feature class, using
' either a fixed distance or a numeric field of the input layer. ParameterInfo declares seven
' parameters in a fixed order, and Validate and Execute both read them by that index, so the order
' cannot change unless both methods change with it. Validate caches the definitions in
' md_Parameters, checks the values and builds the output schema from the input's fields. Execute
' reads the runtime values and runs its checks. It deletes an existing output when overwriting is
' allowed, then hands the work to BufferBuilder.BufferPolylines.
Imports System.ComponentModel
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports App

Namespace JalneVik
Public Class LORBEVANBufferPolylines
	Implements IGPFunction
	Implements IGPToolBackground

	''' <summary>
	''' Scratch slot that holds the parameter value being examined. Both Validate and Execute
	''' overwrite it for each parameter, so it holds nothing meaningful between calls.
	''' </summary>
	Private md_GPValue As IGPValue
	''' <summary>
	''' Cache of the parameter definitions, filled on the first Validate call. Execute shadows it
	''' with a local variable and never reads this field.
	''' </summary>
	Private md_Parameters As IArray
	Private md_GPUtilities As GPUtilities = New GPUtilities

	Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
		Get
			' Background support comes from NativeMethods. The setter discards whatever value it
			' is given.
			Return NativeMethods.IsBackgroundEnabled()
		End Get
		Set(value As Boolean)
		End Set
	End Property

	Private ReadOnly Property IGPFunction_DisplayName As String Implements IGPFunction.DisplayName
		Get
			Return "BufferEspecial"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
		Get
			' The function name object is produced by NameFactory from a fixed identifier instead
			' of being built here.
			Return CType(NameFactory.CreateFunctionName(113), IName)
		End Get
	End Property

	Private ReadOnly Property IGPFunction_HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
		Get
			Return 1007

		End Get
	End Property

	Private ReadOnly Property IGPFunction_HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
		Get
			' The help file is looked up in the application's install directory, so it moves with
			' the installation.
			Return AppServices.ApplicationInstance.Info.DirectoryPath & "\TOOLS.chm"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
		Get
			Return "essentials.xml"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
		Get
			Return "Spatial Analyst Tools"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
		Get
			Return Nothing
		End Get
	End Property

	Private Function IGPFunction_GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
		Return Nothing
	End Function

	Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
		' Licensing is decided entirely by KeyTable.
		Return KeyTable.IsLicensed()
	End Function

	Private ReadOnly Property IGPFunction_ParameterInfo As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
		Get
			' This empty UID is later assigned as the control of the distance-field parameter.
			Dim pClassID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
			Try

				' Parameters are added in this order: in_features 0, out_feature_class 1, field 2,
				' distance 3, unidad 4, side_type 5 and flat_ends 6. Validate and Execute rely on
				' these positions.
				Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array

				Dim pParameter As IGPParameterEdit = New GPParameter
				Dim pFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
				' Only polyline feature classes can be picked as input.
				pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)

				pParameter.DataType = New GPFeatureLayerType
				pParameter.Domain = pFeatureClassDomain
				pParameter.Value = New GPFeatureLayer
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = "Capa de Entrada"
				pParameter.Name = "in_features"
				pParameter.Enabled = True
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				parameters.Add(pParameter)


				pParameter = New GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
				pParameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
				' Validate replaces this output value with a derived schema once an output path is
				' entered.
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
				pParameter.DisplayName = "Capa de Salida"
				pParameter.Enabled = True
				pParameter.Name = "out_feature_class"
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				parameters.Add(pParameter)

				pParameter = New GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
				' The field domain accepts only numeric types (short and long integers, single and
				' double), so any field picked can serve as a distance.
				Dim pFieldDomain As IGPFieldDomain = New GPFieldDomain
				pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
				pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
				pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
				pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
				pParameter.Domain = pFieldDomain
				pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = "Campo de Distancia"
				pParameter.Enabled = True
				' The field list comes from whatever layer is chosen in in_features.
				pParameter.AddDependency("in_features")
				pParameter.Name = "field"
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				pParameter.ControlCLSID = pClassID
				parameters.Add(pParameter)

				pParameter = New GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
				pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = "Distancia Buffer"
				pParameter.Enabled = True
				pParameter.Name = "distance"
				' The field and distance parameters are both optional. Execute rejects a run where
				' neither one is supplied.
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				parameters.Add(pParameter)

				pParameter = New GPParameter
				pParameter.DataType = New GPStringType
				pParameter.Value = New GPString
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = "Unida de la Distancia de Buffer"
				pParameter.Enabled = True
				pParameter.Name = "unidad"
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				' The unit is limited to three coded values, and Execute passes the chosen text
				' unchanged to BufferBuilder.
				Dim pVDomain As IGPCodedValueDomain = New GPCodedValueDomain
				pVDomain.AddStringCode("METROS", "METROS")
				pVDomain.AddStringCode("KILOMETROS", "KILOMETROS")
				pVDomain.AddStringCode("PIES", "PIES")
				pParameter.Domain = pVDomain
				parameters.Add(pParameter)

				pParameter = New GPParameter
				pParameter.DataType = New GPStringType
				pParameter.Value = New GPString
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = "Tipo de Buffer"
				pParameter.Enabled = True
				pParameter.Name = "side_type"
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				Dim pVDomainSF As IGPCodedValueDomain = New GPCodedValueDomain
				' Execute compares the chosen text against these same two resource strings, so the
				' domain and that comparison must stay in step.
				pVDomainSF.AddStringCode(ResourceLoader.GetString(59701), ResourceLoader.GetString(59701))
				pVDomainSF.AddStringCode(ResourceLoader.GetString(59712), ResourceLoader.GetString(59712))
				pParameter.Domain = pVDomainSF

				parameters.Add(pParameter)


				pParameter = New GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
				pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = "Segmentos Planos"
				pParameter.Enabled = True
				pParameter.Name = "flat_ends"
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				parameters.Add(pParameter)

				Return parameters
			Catch
				' Any failure while building the definitions returns Nothing instead of a partial
				' list.
				Return Nothing
			End Try

		End Get
	End Property

	Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
		Dim LyrIn As IFeatureClass = Nothing
		Dim m_GPMessages As IGPMessages = New GPMessages
		Dim pResponse As String = String.Empty
		Try


			' A license is checked out on every validation pass, before any parameter is
			' inspected.
			NativeMethods.CheckOutLicense()
			' The definitions are built only once and then reused by later validations.
			If (md_Parameters Is Nothing) Then md_Parameters = IGPFunction_ParameterInfo
			' pass the work to the default IGPFunction Validation method
			' the purpose here is to validate the Input format before attempting
			' to do any processing
			m_GPMessages = md_GPUtilities.InternalValidate(md_Parameters, paramvalues, updateValues, True, envMgr)

			' access all of the input parameters and construct a message if there are
			' any errors with parameter types
			Dim pGPParam As IGPParameter
			Dim pParam As IGPParameter
			Dim i As Integer
			' The same index i is used for the definitions and for paramvalues, so paramvalues
			' must arrive in ParameterInfo order.
			For i = 0 To md_Parameters.Count - 1

				pGPParam = CType(md_Parameters.Element(i), IGPParameter)
				' use the local gpParam array to get the parameter values
				pParam = CType(paramvalues.Element(i), IGPParameter)
				' Values bound to variables are unwrapped here, so the checks below see the real
				' value.
				md_GPValue = md_GPUtilities.UnpackGPValue(pParam)
				' get the current Message associated with this parameter.

				Dim pGPMessage As IGPMessage = m_GPMessages.GetMessage(i)
				' access the first parameter
				If Not md_GPValue.IsEmpty Then
					' The decoded input class in LyrIn is not used further in this method.
					If i = 0 Then 'Capa de Entrada
						If md_GPUtilities.Exists(md_GPValue) = True Then
							Dim pInData As String = md_GPValue.GetAsText()
							If pInData.Contains(ResourceLoader.GetString(53818)) = True Then pInData = PathNormalizer.RemoveQuotes(pInData)
							md_GPUtilities.DecodeFeatureLayer(md_GPValue, LyrIn, Nothing)
						End If
					ElseIf i = 1 Then 'Capa de Salida
						Dim pOutData As String = md_GPValue.GetAsText()
						' The output text is passed through PathNormalizer.RemoveQuotes when it
						' contains the resource marker, before the short file name is taken.
						If pOutData.Contains(ResourceLoader.GetString(53818)) = True Then pOutData = PathNormalizer.RemoveQuotes(pOutData)
						Dim pShorFileName As String = FieldHelper.GetShortFileName(pOutData)

						' The output schema is only derived once a file name can be taken from the
						' output path.
						If Not pShorFileName = String.Empty Then

							Dim pParameter As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
							Dim pValue As IGPValue = md_GPUtilities.UnpackGPValue(pParameter)
							' Without a decodable input table there are no fields to copy. Exit
							' Try then skips the rest of the loop, so the remaining parameters get
							' no further checks in this call.
							Dim gpFeatureClass As IDETable = md_GPUtilities.DecodeDETable(pValue)
							If (gpFeatureClass Is Nothing) Then Exit Try
							Dim pDEFeatureClass As IDEFeatureClass = CType(gpFeatureClass, IDEFeatureClass)
							Dim pFields As IFieldsEdit = CType(gpFeatureClass.Fields, IFieldsEdit)
							Dim pDEFields As IClone = CType(pFields, IClone)
							' The input's field collection is cloned so that the edits below never
							' touch the input layer's own schema.
							Dim pFieldsEdit As IFieldsEdit = CType(pDEFields.Clone, IFieldsEdit)

							Dim pFieldsEditCheck As IFields = Nothing
							' The output's short file name decides which field set the output
							' gets. A name that matches none of the listed resource strings is
							' reported as an error on the output parameter.
							If pShorFileName = ResourceLoader.GetString(62093) Then

								pFieldsEditCheck = FieldHelper.GetFieldsPolyDistanceNearTab(CType(pFieldsEdit, IFields), Nothing)
							ElseIf pShorFileName = ResourceLoader.GetString(66182) Or pShorFileName = ResourceLoader.GetString(62112) Then

								Dim pIsValid As Boolean = True
								' CheckOutputPath reports through pIsValid. An invalid path adds
								' an error and ends validation for this pass.
								If FieldHelper.CheckOutputPath(pOutData, pIsValid) Then
									If Not pIsValid Then
										m_GPMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155214))
										Exit Try
									End If
								End If
								pFieldsEditCheck = FieldHelper.GetFieldsBuffer(CType(pFieldsEdit, IFields))
							Else
								m_GPMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155366))
								Exit Try
							End If

							' If the helper returns Nothing, the output keeps the cloned input
							' fields unchanged.
							If pFieldsEditCheck IsNot Nothing Then pFieldsEdit = CType(pFieldsEditCheck, IFieldsEdit)

							Dim genericClone As IClone = CType(md_GPValue, IClone)
							' The output value is cloned, and the clone is given polygon geometry
							' plus the chosen fields. This way the dialog shows the schema of the
							' buffered polygons.
							Dim gpOutPutFeatureClass As IGPValue = CType(genericClone.Clone, IGPValue)
							Dim resDEFeatureClass As IDEFeatureClass = CType(gpOutPutFeatureClass, IDEFeatureClass)
							resDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon

							Dim resDETable As IDETable = CType(resDEFeatureClass, IDETable)

							resDETable.Fields = CType(pFieldsEdit, IFields)

							gpOutPutFeatureClass = CType(resDETable, IGPValue)
							' The derived schema is written back into the runtime parameter from
							' paramvalues, which is how the caller receives the updated output
							' description.
							md_GPUtilities.PackGPValue(gpOutPutFeatureClass, pParam)
						End If

					ElseIf i = 3 Then 'Distancia Buffer
						' Text that is not numeric makes CDbl throw, so it ends up in the general
						' error added by the Catch block instead of this message.
						If CDbl(md_GPValue.GetAsText) < 0 Then
							m_GPMessages.ReplaceError(i, 2, pGPParam.DisplayName & " <  0 .")
						End If

					ElseIf i = 4 Then


					ElseIf i = 5 Then 'Tipo de Buffer
					End If
				End If
			Next
		Catch
			' Any exception produces one general error that includes Err.Description. The messages
			' gathered so far are still returned.
			m_GPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
		End Try

		' Messages are returned even when Exit Try stopped the loop early.
		Return m_GPMessages
	End Function

	Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
		Dim FcLayerIn As IFeatureClass = Nothing
		Dim FcLayerOut As IFeatureClass


		Dim pGPParam As IGPParameter
		Dim LyrDistance As IFeatureClass = Nothing
		Dim bStatusShown As Boolean = False

		Try

			' From here on, a local md_Parameters holds the runtime values; the field keeps the
			' definitions that Validate built.
			Dim md_Parameters As IArray = paramvalues
			'Capa de entrada
			pGPParam = CType(md_Parameters.Element(0), IGPParameter)
			md_GPValue = pGPParam.Value
			' Each value may be bound to a model variable, so every read unwraps it before use.
			' The same pattern repeats for every parameter below.
			If TypeOf md_GPValue Is IGPVariable Then md_GPValue = md_GPUtilities.UnpackGPValue(md_GPValue)
			md_GPUtilities.DecodeFeatureLayer(md_GPValue, FcLayerIn, Nothing)

			pGPParam = CType(md_Parameters.Element(1), IGPParameter)
			md_GPValue = pGPParam.Value
			If TypeOf md_GPValue Is IGPVariable Then md_GPValue = md_GPUtilities.UnpackGPValue(md_GPValue)
			Dim pOutData As String = md_GPValue.GetAsText
			Dim pGPSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
			Dim pOutVal As IGPValue = Nothing
			' An existing output is only remembered here. It is deleted later, after every input
			' has been read and checked, so a run that stops early leaves the existing data in
			' place.
			If md_GPUtilities.Exists(md_GPValue) Then
				If (pGPSettings.OverwriteOutput) Then
					pOutVal = md_GPValue
				Else
					' When overwriting is off, an existing output stops the run with an error.
					message.AddError(2, pOutData & ResourceLoader.GetString(153605))
					Exit Sub
				End If
			End If


			pGPParam = CType(md_Parameters.Element(2), IGPParameter)
			Dim pFieldName As String = ""
			md_GPValue = pGPParam.Value
			If TypeOf md_GPValue Is IGPVariable Then md_GPValue = md_GPUtilities.UnpackGPValue(md_GPValue)
			' An empty field parameter leaves pFieldName as "", which the check below treats as
			' "no field".
			If Not md_GPValue.IsEmpty Then pFieldName = Trim(md_GPValue.GetAsText)
			'Buffer
			pGPParam = CType(md_Parameters.Element(3), IGPParameter)
			Dim pDistance As Double = 0

			md_GPValue = pGPParam.Value
			If TypeOf md_GPValue Is IGPVariable Then md_GPValue = md_GPUtilities.UnpackGPValue(md_GPValue)

			If Not md_GPValue.IsEmpty Then pDistance = CDbl(md_GPValue.GetAsText)
			' A run needs at least a field or a non-zero distance. For example, with field "" and
			' distance 0 it stops here.
			If (pFieldName = "" And pDistance = 0) Then
				message.AddError(2, "Debe elegir un campo o ingresar una distancia valida")
				Exit Sub
			End If

			Dim bf As Boolean
			' bf is True exactly when the distance is not positive. For example, a distance of 25
			' gives False and 0 gives True. Given the check above, a distance of 0 can only reach
			' this point when a field name was supplied.
			If pDistance > 0 Then
				bf = False
			Else
				bf = True
			End If

			'************************************************************************************ Unidad del Buffer
			pGPParam = CType(md_Parameters.Element(4), IGPParameter)
			md_GPValue = pGPParam.Value
			If TypeOf md_GPValue Is IGPVariable Then md_GPValue = md_GPUtilities.UnpackGPValue(md_GPValue)
			Dim pSelUni As String = md_GPValue.GetAsText
			'***********************************************************************************
			pGPParam = CType(md_Parameters.Element(5), IGPParameter)
			md_GPValue = pGPParam.Value
			If TypeOf md_GPValue Is IGPVariable Then md_GPValue = md_GPUtilities.UnpackGPValue(md_GPValue)
			Dim pType As String = md_GPValue.GetAsText
			Dim pPtype As Boolean
			' The side type text is mapped to a Boolean by comparing it with the same two resource
			' strings used in the domain. Any other text stops the run with an error.
			If pType = ResourceLoader.GetString(59712) Then
				pPtype = True
			ElseIf pType = ResourceLoader.GetString(59701) Then
				pPtype = False
			Else
				message.AddError(2, ResourceLoader.GetString(185971))
				Exit Sub
			End If


			pGPParam = CType(md_Parameters.Element(6), IGPParameter)
			md_GPValue = pGPParam.Value

			If TypeOf md_GPValue Is IGPVariable Then md_GPValue = md_GPUtilities.UnpackGPValue(md_GPValue)
			' The flat_ends value is read as an IGPBoolean, and its Value is passed to the buffer
			' builder.
			Dim pGPBoolean As IGPBoolean = CType(md_GPValue, IGPBoolean)
			Dim pBooleanValue As Boolean = pGPBoolean.Value

			'*********************************************************************************'

			If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
				' If the lookup-table sum does not come out as expected, an error is shown and the
				' run stops before anything is deleted or written.
				Dim bShown As Boolean = NativeMethods.ShowError(ResourceLoader.GetString(148))
				Exit Sub
			End If
			' The key check also runs before the output is deleted. Because the If is on a single
			' line, Exit Sub runs only when the key is invalid.
			If Not KeyTable.IsValidKey(KeyTable.GetKey()) Then NativeMethods.ShowError(ResourceLoader.GetString(148)) : Exit Sub

			If pOutVal IsNot Nothing Then
				message.AddWarning(pOutData & ResourceLoader.GetString(153542))
				' The old output is deleted only at this point, once every input and check has
				' passed, and a warning records the overwrite.
				md_GPUtilities.Delete(pOutVal)
			End If

			Dim code_sm As String = ResourceLoader.GetString(155425)
			Dim str_this_name As String = IGPFunction_DisplayName
			DialogHelper.ShowStatus(ResourceLoader.GetString(155480), str_this_name, True)
			' The flag records that a status display was opened, so the Catch block knows to close
			' it.
			bStatusShown = True

			' BufferBuilder receives every value gathered above. A Nothing result is treated as a
			' failure, and the error message includes the tool name and code_sm.
			FcLayerOut = BufferBuilder.BufferPolylines(FcLayerIn, pOutData, pSelUni, pPtype, pBooleanValue, bf, pDistance, pFieldName, code_sm)
			If FcLayerOut Is Nothing Then
				message.AddError(2, ResourceLoader.GetString(153836) & str_this_name & code_sm)
				DialogHelper.ShowStatus(ResourceLoader.GetString(54021), str_this_name, True)
				' Every exit after the status was shown ends with this closing call, so the
				' display is not left open.
				DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
				Exit Sub
			End If
			DialogHelper.ShowStatus(ResourceLoader.GetString(54127), str_this_name, True)
			DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
		Catch
			message.AddError(2, ResourceLoader.GetString(186022) & Err.Description)
			' The status is closed only if it was opened, because failures before that point never
			' showed it.
			If bStatusShown Then DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
		End Try
	End Sub


End Class
End Namespace
