' Implements a geoprocessing tool that reads a feature layer and writes an info file through
' BufferBuilder.Ungeneralize, driven by a generalization type and a measured flag. ParameterInfo
' defines four parameters in a fixed order, and Validate and Execute both read them by that
' position. Validate builds the parameter definitions on its first call and keeps them for later
' calls, then adjusts the framework's per-parameter messages. Execute unpacks each value, maps the
' generalization type, passes two product checks, removes any existing output file and then runs
' the conversion.
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANUngenerate
	Implements IGPFunction, IGPToolBackground

	''' <summary>
	''' Holds the unpacked value of whichever parameter is being handled; Validate and Execute both
	''' overwrite it, so it carries nothing useful from one call to the next.
	''' </summary>
	Dim gpParamValue As IGPValue
	''' <summary>
	''' Parameter definitions that Validate fills from ParameterInfo on its first call and reuses
	''' after that; Execute declares a local of the same name that hides this field.
	''' </summary>
	Dim gpParams As IArray
	Dim gpUtilities As IGPUtilities = New GPUtilities

	Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
		Get
			' Assigning this property has no effect, so the getter always reports what
			' NativeMethods.BackgroundEnabled returns.
			Return NativeMethods.BackgroundEnabled()
		End Get
		Set(ByVal value As Boolean)

		End Set
	End Property
	Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
		Get
			Return ResourceLoader.GetString(31284)
		End Get
	End Property
	Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
		Get
			Return CType(NameFactory.CreateName(83), IName)
		End Get
	End Property
	Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
		Get
			Return 1149
		End Get
	End Property
	Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
		Get
			' The resource string is appended to the application directory exactly as it is, with
			' no separator added between them.
			Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
		End Get
	End Property
	Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
		Get
			Return ResourceLoader.GetString(172733)
		End Get
	End Property
	Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
		Get
			Return ResourceLoader.GetString(4934)
		End Get
	End Property
	Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
		Get
			Return Nothing
		End Get
	End Property
	Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
		Return Nothing
	End Function
	Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
		Return KeyTable.IsLicensed()
	End Function
	''' <summary>
	''' Positions 0 to 3 form the contract with Validate and Execute, which index values by
	''' position, so reordering or inserting a parameter here means changing both of them.
	''' </summary>
	Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
		Get
			'0 FeatureClass
			'1 GenerateInfoFile File
			'2 Generalization Type
			'3 Measured or Interpreted
			Try
				Dim paramArr As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
				Dim param As IGPParameterEdit

				param = New GPParameter
				With param
					.DataType = New GPFeatureLayerType
					.Value = New GPFeatureLayer
					.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ResourceLoader.GetString(153949)
					.Name = ResourceLoader.GetString(153976)
					.Enabled = True
					.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				End With
				paramArr.Add(param)

				param = New GPParameter
				With param
					' An output file parameter: Validate turns an existing file into a warning,
					' and Execute deletes that file before it writes.
					.DataType = New DEFileType
					.Value = New DEFile
					.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
					.DisplayName = ResourceLoader.GetString(172772)
					.Enabled = True
					.Name = ResourceLoader.GetString(170150)
					.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				End With
				paramArr.Add(param)

				param = New GPParameter
				With param
					.DataType = New GPStringType
					.Value = New GPString
					.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ResourceLoader.GetString(172805)
					.Enabled = True
					.Name = ResourceLoader.GetString(172805)
					.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
					' Limits the string to three choices, each using the same resource string for
					' its code and its shown name; Execute maps these choices again on its own.
					Dim gpCodedValueDomain As IGPCodedValueDomain = New GPCodedValueDomain
					gpCodedValueDomain.AddStringCode(ResourceLoader.GetString(99569), ResourceLoader.GetString(99569))
					gpCodedValueDomain.AddStringCode(ResourceLoader.GetString(99580), ResourceLoader.GetString(99580))
					gpCodedValueDomain.AddStringCode(ResourceLoader.GetString(172824), ResourceLoader.GetString(172824))
					.Domain = CType(gpCodedValueDomain, IGPDomain)
				End With
				paramArr.Add(param)


				param = New GPParameter
				With param
					.DataType = New GPBooleanType
					.Value = New GPBoolean
					.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ResourceLoader.GetString(172831)
					.Enabled = True
					.Name = ResourceLoader.GetString(172866)
					' Optional, yet Execute casts its value straight to IGPBoolean and reads Value
					' without checking whether it is empty.
					.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				End With
				paramArr.Add(param)

				Return paramArr
			Catch
				Return Nothing
			End Try
		End Get
	End Property
	Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
		Dim newInputFC As IFeatureClass = Nothing
		Dim gpMessage As IGPMessage
		Dim gpMessages As IGPMessages = New GPMessages
		Dim param As IGPParameter
		Dim gpValue As IGPParameter
		Dim pathFolderName As String = ""

		Try
			NativeMethods.InitLicense()
			If gpParams Is Nothing Then
				gpParams = IGPFunction_ParameterInfo
			End If
			' InternalValidate applies the framework's standard checks and returns messages
			' indexed like gpParams, which is why GetMessage(i) lines up with parameter i.
			gpMessages = gpUtilities.InternalValidate(gpParams, paramvalues, updateValues, True, envMgr)
			For i As Integer = 0 To gpParams.Count - 1 Step 1
				param = gpParams.Element(i)
				gpValue = paramvalues.Element(i)
				gpParamValue = gpUtilities.UnpackGPValue(gpValue)
				'get the GPMessage for the current parameter
				gpMessage = gpMessages.GetMessage(i)
				' Empty values skip the custom checks, so whatever message InternalValidate
				' produced for them stands.
				If Not gpParamValue.IsEmpty() Then
					Select Case i
						Case 0
							Dim exists As Boolean = gpUtilities.Exists(gpParamValue)
							If exists Then
								Dim feature As String = gpParamValue.GetAsText()
								If feature.Contains(ResourceLoader.GetString(53818)) Then
									feature = PathNormalizer.GetParentFolder(feature)
								End If
								Dim queryFilter As IQueryFilter = Nothing
								' Decoding resolves the layer into its feature class and query
								' filter, and it runs only when the layer exists.
								gpUtilities.DecodeFeatureLayer(gpParamValue, newInputFC, queryFilter)
							End If

						Case 1
							'The output infoFile should not be an existing value to the GP tool.
							Dim modifyName As Boolean = gpUtilities.Exists(gpParamValue)
							If modifyName = True Then
								' A warning, not an error, lets the tool still run against an
								' existing output, which Execute later deletes.
								gpMessages.ReplaceWarning(i, param.DisplayName & ResourceLoader.GetString(153542))
							End If

						Case 2

						Case 3

					End Select
				End If
			Next i

			Return gpMessages

		Catch
			' Any exception during validation becomes an error with code 2, with Err.Description
			' placed between two resource strings.
			gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
			Return gpMessages
		End Try
	End Function

	Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
		Dim measured As Boolean
		Dim gpboolval As IGPBoolean
		Dim newInputFC As IFeatureClass = Nothing
		Try
			' Values are read by position from the array the framework passes in, not from the
			' cached definitions.
			Dim gpParams As IArray = paramvalues
			Dim param As IGPParameter = CType(gpParams.Element(0), IGPParameter)
			gpParamValue = param.Value
			' A value passed as a variable is unpacked to its underlying value first; the same
			' step repeats for each parameter below.
			If TypeOf gpParamValue Is IGPVariable Then gpParamValue = gpUtilities.UnpackGPValue(gpParamValue)
			Dim queryFilter As IQueryFilter = Nothing
			gpUtilities.DecodeFeatureLayer(gpParamValue, newInputFC, queryFilter)

			param = CType(gpParams.Element(1), IGPParameter)
			gpParamValue = param.Value
			If TypeOf gpParamValue Is IGPVariable Then gpParamValue = gpUtilities.UnpackGPValue(gpParamValue)
			Dim infoFile As String = gpParamValue.GetAsText()

			'Remove outinfo file, once the checks below have passed
			Dim bRemoveInfo As Boolean = False
			If gpUtilities.Exists(gpParamValue) Then
				bRemoveInfo = True

			End If
			param = CType(gpParams.Element(2), IGPParameter)
			gpParamValue = param.Value
			If TypeOf gpParamValue Is IGPVariable Then gpParamValue = gpUtilities.UnpackGPValue(gpParamValue)
			Dim generalizationtype As String = gpParamValue.GetAsText()
			' The input is upper-cased and the resource strings are not, so a match needs them
			' stored in upper case. An unmatched value ends the run with an error, and any existing
			' output is kept.
			If UCase(generalizationtype) = ResourceLoader.GetString(172901) Then
				generalizationtype = ResourceLoader.GetString(66455)
			ElseIf UCase(generalizationtype) = ResourceLoader.GetString(172912) Then
				generalizationtype = ResourceLoader.GetString(67119)
			ElseIf UCase(generalizationtype) = ResourceLoader.GetString(172923) Then
				generalizationtype = ResourceLoader.GetString(75205)
			Else
				message.AddError(2, ResourceLoader.GetString(172930))
				Return
			End If

			param = CType(gpParams.Element(3), IGPParameter)
			gpParamValue = param.Value
			If TypeOf gpParamValue Is IGPVariable Then gpParamValue = gpUtilities.UnpackGPValue(gpParamValue)
			gpboolval = CType(gpParamValue, IGPBoolean)
			measured = gpboolval.Value

			' Check product and extensions
			If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
				Dim DidCheck As Boolean
				DidCheck = NativeMethods.CheckProduct(ResourceLoader.GetString(148))
				Exit Sub
			End If

			' A second gate: without the extension for the current license level, the product
			' check runs and the tool exits before touching the output.
			If Not KeyTable.HasExtension(KeyTable.LicenseLevel()) Then
				Dim catchC As Boolean = NativeMethods.CheckProduct(ResourceLoader.GetString(148))
				Exit Sub
			End If

			If bRemoveInfo Then
				message.AddWarning(infoFile + ResourceLoader.GetString(153542))
				' Dir$ returns an empty string for a missing path, so Kill, which raises an error
				' on a missing file, is called only when the file is actually there.
				If Len(Dir$(infoFile)) > 0 Then
					Kill(infoFile)  ' Remove the .info file.
				End If
			End If

			' Run
			Dim ErrorDescription As String = String.Empty
			Dim DidGoodOrBad As Boolean
			' Passes the decoded input feature class, the output path, the measured flag and the
			' mapped generalization type, while the other arguments stay fixed.
			DidGoodOrBad = BufferBuilder.Ungeneralize(newInputFC, infoFile, False, measured, True, generalizationtype, Nothing)
			If Not (DidGoodOrBad) Then
				message.AddError(2, ResourceLoader.GetString(171735) & ErrorDescription)
				Exit Sub
			End If

		Catch
			' An exception anywhere in Execute is reported as one error with code 2, carrying
			' Err.Description.
			message.AddError(2, ResourceLoader.GetString(172975) & Err.Description)
		End Try
	End Sub
End Class
End Namespace
