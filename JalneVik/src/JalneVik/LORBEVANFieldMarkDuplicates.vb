' Implements a geoprocessing tool that marks duplicate values in a chosen field of a feature
' layer. ParameterInfo declares four parameters in a fixed order: input layer (0), field (1), a
' string choice (2) and a derived output layer (3). Validate and Execute read parameters by these
' positions. Validate runs the framework's checks, then copies the input layer's description and,
' when a choice is set, adds an integer field to the copy and packs it into the output parameter.
' Execute unpacks the layer, field name and choice, turns the choice into a Boolean and passes
' them to DuplicateFinder.MarkDuplicates.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
Public Class LORBEVANFieldMarkDuplicates
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch holder for the value currently being unpacked, shared by Validate and Execute and
    ''' overwritten at each parameter step, so it carries no meaning between calls.
    ''' </summary>
    Dim lookup As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Filled from ParameterInfo on the first Validate call and reused afterwards as the template
    ''' that InternalValidate compares incoming values against.
    ''' </summary>
    Dim params As ESRI.ArcGIS.esriSystem.IArray

    ''' <summary>
    ''' Shared helper for unpacking, packing, decoding and validating geoprocessing values in every
    ''' method below.
    ''' </summary>
    Private m_gpUtilities As ESRI.ArcGIS.Geoprocessing.IGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            'function display name, which is shown in the toolbox.
            Return ResourceLoader.GetString(62312)
        End Get

    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            'fullname of the function.
            'used by ArcCatalog to store the tool in the toolbox under the system folder.
            Return CType(NameFactory.CreateName(145), ESRI.ArcGIS.esriSystem.IName)
        End Get

    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            'context ID in the help file that corresponds to this function
            Return 1560
        End Get

    End Property


    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            'help file name and location
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get

    End Property


    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            'metadata file name
            Return ResourceLoader.GetString(167493)
        End Get

    End Property


    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            'function name
            Return ResourceLoader.GetString(7628)
        End Get

    End Property

    ''' <summary>
    ''' Returning Nothing leaves the framework to build its default dialog from ParameterInfo.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

''' <summary>
''' No custom renderer is supplied for any parameter.
''' </summary>
Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
    Return Nothing
End Function

'This function determines if the given tool is licensed to run.
Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
   'tool can be executed
   Return True
End Function

' the parameters of the tool and the types of data that can fill them
Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
Get

    ' A new, unset UID; it is assigned as the field parameter's ControlCLSID below.
    Dim cellvalueid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
    ' Any failure while building the parameters makes the property return Nothing instead of a
    ' partial array.
    Try

        Dim outParams     As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
        Dim prmFld        As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit3 = New ESRI.ArcGIS.Geoprocessing.GPParameter
        Dim prmTable      As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit3 = New ESRI.ArcGIS.Geoprocessing.GPParameter
        Dim prmFC   As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit3 = New ESRI.ArcGIS.Geoprocessing.GPParameter
        Dim fc As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain

        ' Parameter 0, the required input feature layer; its name is the one the field and choice
        ' parameters depend on.
        prmTable.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
        prmTable.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
        prmTable.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        prmTable.DisplayName = ResourceLoader.GetString(153949)
        prmTable.Name = ResourceLoader.GetString(153976)
        prmTable.Enabled = True
        prmTable.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        outParams.Add(prmTable)

        ' Parameter 1, the field to check, limited by the domain below to the listed numeric,
        ' string, date, blob and XML field types.
        prmFld.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
        Dim PrmFldDom As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate)
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob)
        PrmFldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeXML)
        prmFld.Domain = CType(PrmFldDom, ESRI.ArcGIS.Geodatabase.IGPDomain)
        prmFld.Value = New ESRI.ArcGIS.Geodatabase.Field
        prmFld.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        prmFld.DisplayName = ResourceLoader.GetString(167550)
        prmFld.Enabled = True
        ' The dependency on the layer parameter's name makes the field list come from the layer
        ' chosen in parameter 0.
        prmFld.AddDependency(ResourceLoader.GetString(153976))
        prmFld.Name = ResourceLoader.GetString(167573)
        prmFld.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        prmFld.ControlCLSID = cellvalueid
        outParams.Add(prmFld)

        ' Parameter 2, a required string picked from a coded-value domain whose codes equal their
        ' display text.
        prmFC.DataType = New GPStringType
        prmFC.Value = New ESRI.ArcGIS.Geoprocessing.GPString
        prmFC.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        prmFC.DisplayName = ResourceLoader.GetString(167590)
        prmFC.Enabled = True
        prmFC.Name = ResourceLoader.GetString(167613)
        prmFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        prmFC.AddDependency(ResourceLoader.GetString(153976))
        fc = New GPCodedValueDomain

        fc.AddStringCode(ResourceLoader.GetString(167636), ResourceLoader.GetString(167636))
        fc.AddStringCode(ResourceLoader.GetString(104075), ResourceLoader.GetString(104075))
        ' The empty code lets the choice stay blank; Validate then skips the schema change, and
        ' Execute treats blank as False.
        fc.AddStringCode("", "")
        prmFC.Domain = CType(fc, ESRI.ArcGIS.Geodatabase.IGPDomain)

        outParams.Add(prmFC)
        Dim prmFeature_Out As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit3 = New ESRI.ArcGIS.Geoprocessing.GPParameter

        ' Parameter 3, a derived output layer that is never entered by the user; Validate packs
        ' the edited copy of the input into it.
        prmFeature_Out.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
        prmFeature_Out.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
        prmFeature_Out.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
        prmFeature_Out.DisplayName = ResourceLoader.GetString(154003)
        prmFeature_Out.Enabled = True
        prmFeature_Out.Name = ResourceLoader.GetString(154044)
        prmFeature_Out.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
        outParams.Add(prmFeature_Out)
        Return outParams
    Catch ex As System.Exception
        Return Nothing
    End Try
End Get
End Property

'Validate the parameters of the tool
Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
	'use a GPMessages class to return errors to the GP framework

	Dim errors As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
	Dim DupValTable As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing
	Dim TabField As ESRI.ArcGIS.Geoprocessing.IGPParameter
	Dim basicField As ESRI.ArcGIS.Geoprocessing.IGPParameter
	Dim Keep As String = String.Empty
    Dim Clsid As ESRI.ArcGIS.esriSystem.IClone = Nothing
	Dim clonedCopy As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing
	Dim errorMessage As ESRI.ArcGIS.Geodatabase.IGPMessage

	Try

        ' Native initialisation runs before any parameter is inspected.
        NativeMethods.Initialize()

        ' empty parameters, fill with defaults, update derived values where necessary
        If params Is Nothing Then params = IGPFunction_ParameterInfo
        ' Returns one message per parameter, so errors.GetMessage(i) lines up with
        ' params.Element(i) in the loop.
        errors = m_gpUtilities.InternalValidate(params, paramvalues, updateValues, True, envMgr)

        ' The choice is read before the loop because the field step (i = 1) needs it, and the loop
        ' only reaches parameter 2 after that step.
        Dim keepValue As ESRI.ArcGIS.Geodatabase.IGPValue = m_gpUtilities.UnpackGPValue(paramvalues.Element(2))
        If Not keepValue.IsEmpty Then Keep = keepValue.GetAsText

        Dim i As Integer
        ' Order matters: step 0 produces the copied layer value that step 1 edits, so a layer must
        ' be set before the field step can do anything.
        For i = 0 To params.Count - 1

            TabField = CType(params.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            basicField = CType(paramvalues.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            lookup = m_gpUtilities.UnpackGPValue(basicField)

            errorMessage = errors.GetMessage(i)

            If i = 0 Then
                If Not lookup.IsEmpty Then
                    If m_gpUtilities.Exists(lookup) Then
                        If m_gpUtilities.Exists(lookup) Then

                            Dim myName As String = lookup.GetAsText
                            If myName.Contains(ResourceLoader.GetString(53818)) Then myName = PathNormalizer.Normalize(myName)
                            DupValTable = lookup

                        End If
                    End If

                    ' Cloning gives step 1 a separate value to edit, so the added field goes onto
                    ' the copy rather than onto the value unpacked from parameter 0.
                    Clsid = CType(lookup, ESRI.ArcGIS.esriSystem.IClone)
                    clonedCopy = CType(Clsid.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)

                End If
            ElseIf i = 1 Then
                ' Runs only when a layer was set at step 0 and a choice is set; with an empty
                ' choice the output keeps the input's schema.
                If Not clonedCopy Is Nothing And Not Keep = String.Empty Then
                    Dim dbltable As ESRI.ArcGIS.Geodatabase.IDETable = m_gpUtilities.DecodeDETable(clonedCopy)
                    Dim pStr As String = lookup.GetAsText
                    Dim FlInFieldObj As ESRI.ArcGIS.Geodatabase.IFieldEdit
                    Dim FieldsObjfl As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(dbltable.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                    ' FindField returns -1 when no field has the looked-up name; only then is an
                    ' integer field added, named by the choice text followed by the same resource
                    ' string.
                    Dim id As Integer = FieldsObjfl.FindField(ResourceLoader.GetString(167641))
                    If id = -1 Then

                        FlInFieldObj = New ESRI.ArcGIS.Geodatabase.Field
                        FlInFieldObj.Name = Keep & ResourceLoader.GetString(167641)
                        FlInFieldObj.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                        FieldsObjfl.AddField(CType(FlInFieldObj, ESRI.ArcGIS.Geodatabase.IField))
                    End If

                    ' Parameter 3 is the derived output; packing the edited copy into it lets the
                    ' framework show the extra field on the output during validation.
                    Dim DetGpout As IGPParameter = CType(paramvalues.Element(3), IGPParameter)
                    dbltable.Fields = CType(FieldsObjfl, IFields)
                    m_gpUtilities.PackGPValue(clonedCopy, DetGpout)
                End If
            ElseIf i = 3 Then

            ElseIf i = 2 Then
                ' Refreshes the choice from the loop's own unpacked value; it equals the value
                ' read before the loop.
                If Not lookup.IsEmpty Then

                    Keep = lookup.GetAsText

                End If
            End If
        Next
        Return errors

    Catch ex As Exception

        ' Any exception is reported as an error with code 2, wrapping Err.Description between two
        ' resource strings, instead of propagating to the framework.
        errors.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
        Return errors
    End Try
End Function

Private Overloads Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

    Dim result As Boolean


	' Both filled ByRef by DecodeFeatureLayer; only the feature class is used afterwards.
	Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
	Dim pFTable As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
	Dim TabField As ESRI.ArcGIS.Geoprocessing.IGPParameter
	Dim fname As String
	Dim msgShown As Boolean

	Try
		Dim params As ESRI.ArcGIS.esriSystem.IArray = paramvalues

		TabField = CType(params.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
		lookup = TabField.Value
		' A parameter may hold a variable rather than a value; unpacking yields the underlying
		' layer. The same step repeats for parameters 1 and 2.
		If TypeOf lookup Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
			lookup = m_gpUtilities.UnpackGPValue(lookup)
		End If
		' Resolves the layer value to its feature class, which MarkDuplicates works on.
		m_gpUtilities.DecodeFeatureLayer(lookup, pFClass, pFTable)

		TabField = CType(params.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
		lookup = TabField.Value
		If TypeOf lookup Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
			lookup = m_gpUtilities.UnpackGPValue(lookup)
		End If
		fname = lookup.GetAsText

		TabField = CType(params.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
		lookup = TabField.Value
        Dim Keep As Boolean
		If TypeOf lookup Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
			lookup = m_gpUtilities.UnpackGPValue(lookup)
		End If

		' The Boolean is True only when the text equals the first coded value (resource 167636); a
		' blank choice, the second coded value or any other text gives False.
		If Len(lookup.GetAsText) = 0 Then
			Keep = False
        ElseIf lookup.GetAsText = ResourceLoader.GetString(167636) Then
            Keep = True
		Else
			Keep = False
		End If

        Dim mstr As String
        ' When the weighted sum of three LookupTables.Offsets entries is not 10, a message is
        ' shown and the tool returns without marking anything and without adding an error.
        If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
            msgShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
            Return
        End If
        mstr = String.Empty
        ' Runs the marking on the feature class with the chosen field name and flag; a False
        ' result is reported below as an error with code 2.
        result = DuplicateFinder.MarkDuplicates(pFClass, fname, Keep, ResourceLoader.GetString(62355))
        If Not result Then
            message.AddError(2, ResourceLoader.GetString(167654) & mstr)
            Return
        End If

    Catch ex As System.Exception
        ' Exceptions from unpacking, decoding or marking are turned into an error message with
        ' code 2 instead of escaping Execute.
        message.AddError(2, ResourceLoader.GetString(167747) & Err.Description)
	End Try

End Sub
End Class
End Namespace
