' Defines a geoprocessing tool that builds a multipoint feature class from a point feature layer
' and reports progress and errors through the framework's message objects. ParameterInfo builds a
' seven-entry parameter template, and both Validate and Execute address those parameters by
' position, so the order it adds them is a contract for the whole class. Validate caches that
' template, runs the framework's internal checks, and then works out the output schema (shape
' type, Z and M flags, extra field) and writes it back into the output parameter. Execute reads
' the same positions, enforces the overwrite rule and the licence checks, deletes any existing
' output, and then calls FeatureClassBuilder2.PointToMultiPoint.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Parameter positions are 0 input layer, 1 output feature class, 2 to 6 field choices; Validate,
''' Execute and ParameterInfo must agree on them.
''' </summary>
Public Class LORBEVANPointToMultipoint
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute, overwritten for each parameter read, so it
    ''' carries no meaning between calls.
    ''' </summary>
    Private in_value As IGPValue
    ''' <summary>
    ''' Parameter template built lazily on the first Validate call and reused afterwards, so
    ''' ParameterInfo is not rebuilt on every validation.
    ''' </summary>
    Private m_parameterInfo As IArray

    ''' <summary>
    ''' One utilities instance serves all unpacking, packing, existence checks, decoding and
    ''' deletion in this class.
    ''' </summary>
    Private gpUtilities As GPUtilities = New GPUtilitiesClass()

#Region "IGPToolBackground Members"

    ''' <summary>
    ''' The setter discards its value, so the getter's native query alone decides background
    ''' execution.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

#End Region

#Region "IGPFunction Members"


    ''' <summary>
    ''' Execute also uses this text as the title passed to every progress update.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(32820)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Dim name As Int32 = 87
            ' The name object comes from a fixed numeric key passed to NameFactory.
            Return NameFactory.GetNameObject(name)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1030
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is the application's directory with a resource string appended, so
            ' that string must carry the relative file part.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(162083)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(5094)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The tool is offered only when this licence check returns True; Execute still runs its
        ' own session checks.
        Return KeyTable.CheckLicense()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' One control UID is created here and assigned to all five field parameters, so they
            ' share the same control.
            Dim uidClass As UID = New UIDClass
            Try
                CType(uidClass, IUID).Value = ResourceLoader.GetString(152444)
                Dim in_Array As IArray = New ArrayClass

                ' Position 0 is the required input layer, restricted to point geometry; its Name
                ' is the dependency key used by every field parameter below.
                Dim in_Param As IGPParameterEdit = New GPParameterClass
                Dim in_FeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                in_FeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                in_Param.DataType = New GPFeatureLayerTypeClass
                in_Param.Domain = in_FeatureClassDomain
                in_Param.Value = New GPFeatureLayerClass
                in_Param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_Param.DisplayName = ResourceLoader.GetString(153949)
                in_Param.Name = ResourceLoader.GetString(153976)
                in_Param.Enabled = True
                in_Param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                in_Array.Add(in_Param)

                ' Position 1 is the required output feature class; Validate replaces its value
                ' with a schema derived from the input.
                in_Param = New GPParameterClass
                in_Param.DataType = New DEFeatureClassTypeClass
                in_Param.Value = New DEFeatureClassClass
                in_Param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                in_Param.DisplayName = ResourceLoader.GetString(154003)
                in_Param.Enabled = True
                in_Param.Name = ResourceLoader.GetString(154044)
                in_Param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                in_Array.Add(in_Param)

                ' Position 2 is a required field of the input layer, allowing numeric or string
                ' types; Execute passes its text as the third argument of PointToMultiPoint.
                in_Param = New GPParameterClass
                in_Param.DataType = New FieldTypeClass
                Dim in_fields As IGPFieldDomain = New GPFieldDomainClass
                in_fields.AddType(esriFieldType.esriFieldTypeSmallInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeSingle)
                in_fields.AddType(esriFieldType.esriFieldTypeDouble)
                in_fields.AddType(esriFieldType.esriFieldTypeString)
                in_Param.Domain = in_fields
                in_Param.Value = New FieldClass
                in_Param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_Param.DisplayName = ResourceLoader.GetString(162136)
                in_Param.Enabled = True
                ' Depending on parameter 0's Name makes the field list come from the selected
                ' input layer.
                in_Param.AddDependency(ResourceLoader.GetString(153976))
                in_Param.Name = ResourceLoader.GetString(162175)
                in_Param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                in_Param.ControlCLSID = uidClass
                in_Array.Add(in_Param)

                ' Position 3 is optional and also accepts a geometry field; Validate uses it to
                ' decide HasZ, and Execute passes it on as XFN.
                in_Param = New GPParameterClass
                in_Param.DataType = New FieldTypeClass
                in_fields = New GPFieldDomainClass
                in_fields.AddType(esriFieldType.esriFieldTypeSmallInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeSingle)
                in_fields.AddType(esriFieldType.esriFieldTypeDouble)
                in_fields.AddType(esriFieldType.esriFieldTypeGeometry)
                in_Param.Domain = in_fields
                in_Param.Value = New FieldClass
                in_Param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_Param.DisplayName = ResourceLoader.GetString(161626)
                in_Param.Enabled = True
                in_Param.AddDependency(ResourceLoader.GetString(153976))
                in_Param.Name = ResourceLoader.GetString(161758)
                in_Param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                in_Param.ControlCLSID = uidClass
                in_Array.Add(in_Param)

                ' Position 4 mirrors position 3, but it drives HasM in Validate and is passed on
                ' as YFN.
                in_Param = New GPParameterClass
                in_Param.DataType = New FieldTypeClass
                in_fields = New GPFieldDomainClass
                in_fields.AddType(esriFieldType.esriFieldTypeSmallInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeSingle)
                in_fields.AddType(esriFieldType.esriFieldTypeDouble)
                in_fields.AddType(esriFieldType.esriFieldTypeGeometry)
                in_Param.Domain = in_fields
                in_Param.Value = New FieldClass
                in_Param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_Param.DisplayName = ResourceLoader.GetString(161785)
                in_Param.Enabled = True
                in_Param.AddDependency(ResourceLoader.GetString(153976))
                in_Param.Name = ResourceLoader.GetString(161917)
                in_Param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                in_Param.ControlCLSID = uidClass
                in_Array.Add(in_Param)

                ' Position 5 is optional and numeric only; it is passed to PointToMultiPoint as
                ' ZFN.
                in_Param = New GPParameterClass
                in_Param.DataType = New FieldTypeClass
                in_fields = New GPFieldDomainClass
                in_fields.AddType(esriFieldType.esriFieldTypeSmallInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeSingle)
                in_fields.AddType(esriFieldType.esriFieldTypeDouble)
                in_Param.Domain = in_fields
                in_Param.Value = New FieldClass
                in_Param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_Param.DisplayName = ResourceLoader.GetString(161944)
                in_Param.Enabled = True
                in_Param.AddDependency(ResourceLoader.GetString(153976))
                in_Param.Name = ResourceLoader.GetString(161967)
                in_Param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                in_Param.ControlCLSID = uidClass
                in_Array.Add(in_Param)

                ' Position 6 is optional, numeric or string; it is passed to PointToMultiPoint as
                ' SIDFN.
                in_Param = New GPParameterClass
                in_Param.DataType = New FieldTypeClass
                in_fields = New GPFieldDomainClass
                in_fields.AddType(esriFieldType.esriFieldTypeSmallInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeInteger)
                in_fields.AddType(esriFieldType.esriFieldTypeSingle)
                in_fields.AddType(esriFieldType.esriFieldTypeDouble)
                in_fields.AddType(esriFieldType.esriFieldTypeString)
                in_Param.Domain = in_fields
                in_Param.Value = New FieldClass
                in_Param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_Param.DisplayName = ResourceLoader.GetString(161990)
                in_Param.Enabled = True
                in_Param.AddDependency(ResourceLoader.GetString(153976))
                in_Param.Name = ResourceLoader.GetString(162011)
                in_Param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                in_Param.ControlCLSID = uidClass
                in_Array.Add(in_Param)

                Return in_Array
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns messages built from the template's internal validation, then adjusts the output
    ''' parameter's schema so that downstream tools see a multipoint feature class with the right
    ''' fields and Z/M flags.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim theInputFClass As IFeatureClass = Nothing
        Dim gpMessages As IGPMessages = New GPMessagesClass()
        Dim outputName As String = String.Empty
        Dim input2 As String = ""
        Dim input3 As String = ""
        Try
            NativeMethods.SetLicenseLevel()
            ' The cached template keeps the template and the runtime values separate across
            ' repeated validations.
            If m_parameterInfo Is Nothing Then m_parameterInfo = ParameterInfo
            gpMessages = gpUtilities.InternalValidate(m_parameterInfo, paramvalues, updateValues, True, envMgr)
            ' Positions 3 and 4 are read before the loop because the output schema, built at
            ' position 1, needs them to set HasZ and HasM.
            Dim in_param As IGPParameter = paramvalues.Element(3)
            Dim in_value_aux As IGPValue = gpUtilities.UnpackGPValue(in_param)
            input2 = in_value_aux.GetAsText()
            in_param = paramvalues.Element(4)
            Dim in_value_out As IGPValue = gpUtilities.UnpackGPValue(in_param)
            input3 = in_value_out.GetAsText()

            Dim index As Integer = 0
            For index = 0 To m_parameterInfo.Count - 1
                Dim outputFC As String = ""
                Dim templateInputName As IGPParameter = m_parameterInfo.Element(index)
                Dim param As IGPParameter = paramvalues.Element(index)
                in_value = gpUtilities.UnpackGPValue(param)
                Dim outputFCError As IGPMessage = gpMessages.GetMessage(index)
                ' Empty parameters are skipped entirely, so no output schema is derived until the
                ' output value is set.
                If Not in_value.IsEmpty() Then
                    Select Case index
                        Case 0 'input features layer
                            ' For the input layer only the text form is normalised when it exists;
                            ' no message is produced here.
                            If gpUtilities.Exists(in_value) = True Then

                                outputFC = in_value.GetAsText()

                                If outputFC.Contains(ResourceLoader.GetString(53818)) Then
                                    outputFC = PathNormalizer.RemoveWorkspace(outputFC)
                                End If
                            End If
                        Case 1 'output feature class
                            outputFC = in_value.GetAsText()
                            If outputFC.Contains(ResourceLoader.GetString(53818)) Then
                                outputFC = PathNormalizer.RemoveWorkspace(outputFC)
                            End If
                            ' The output name without its extension selects the schema below, so
                            ' only specific names are accepted.
                            Dim outputFCName As String = FieldHelper.GetFileNameWithoutExtension(outputFC)
                            If Not outputFCName = String.Empty Then

                                Dim paramX As IGPParameter = paramvalues.Element(0)
                                Dim in_value1 As IGPValue = gpUtilities.UnpackGPValue(paramX)
                                ' The input layer is decoded as a table description to obtain its
                                ' fields; without it no output schema can be derived.
                                Dim in_deTable As IDETable = gpUtilities.DecodeDETable(in_value1)

                                If (in_deTable Is Nothing) Then
                                    ' Leaving the loop keeps only the messages from the internal
                                    ' validation.
                                    Exit For
                                End If
                                Dim deFeatureClass As IDEFeatureClass = in_deTable
                                Dim fieldsEdit As IFieldsEdit = in_deTable.Fields
                                Dim c As IClone = fieldsEdit
                                ' The input fields are cloned so that the schema edits below do
                                ' not change the input parameter's description.
                                Dim deFieldsEdit As IFieldsEdit = c.Clone()
                                Dim ipFieldsTemp As IFields = Nothing

                                ' Three accepted names lead to two schema builders; any other name
                                ' falls to the error branch below.
                                If outputFCName = ResourceLoader.GetString(62093) Then

                                    ipFieldsTemp = FieldHelper.GetOutputTableSchema(deFieldsEdit, Nothing)

                                ElseIf outputFCName = ResourceLoader.GetString(66182) Or outputFCName = ResourceLoader.GetString(62112) Then
                                    Dim isMultiDimTable As Boolean = True
                                    ' The helper reports both validity and, through the ByRef
                                    ' flag, whether the output is a multidimension table at all.
                                    Dim isValidMultiDimTable As Boolean = FieldHelper.IsValidMultiDimensionTable(outputFC, isMultiDimTable)

                                    ' An error is raised only when the check fails and the flag is
                                    ' False; when it fails with the flag still True, the
                                    ' multidimension schema is built anyway.
                                    If Not isValidMultiDimTable = True Then
                                        If isMultiDimTable = False Then
                                            gpMessages.ReplaceError(index, 2, templateInputName.DisplayName & ResourceLoader.GetString(155214))

                                            Exit For
                                        End If
                                    End If

                                    ipFieldsTemp = FieldHelper.GetOutputMultiDimensionTableSchema(deFieldsEdit)
                                Else
                                    ' An unsupported output name replaces the position-1 message
                                    ' with an error and stops further schema work.
                                    gpMessages.ReplaceError(index, 2, templateInputName.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For
                                End If

                                ' If a schema builder returns Nothing, the cloned input fields are
                                ' kept as the output schema.
                                If Not ipFieldsTemp Is Nothing Then deFieldsEdit = ipFieldsTemp

                                Dim fLDIdx As Long = deFieldsEdit.FindField(ResourceLoader.GetString(64580))

                                ' A field named by this resource is added as Integer only when
                                ' absent, so repeated validations do not duplicate it.
                                If fLDIdx = -1 Then
                                    Dim field As IFieldEdit
                                    field = New FieldClass()
                                    field.Name_2 = ResourceLoader.GetString(64580)
                                    field.Type_2 = esriFieldType.esriFieldTypeInteger
                                    deFieldsEdit.AddField(field)
                                End If

                                ' The names from positions 3 and 4 are looked up in the output
                                ' schema, not in the input, so a name that the schema builders
                                ' dropped counts as absent.
                                Dim xFieldIdx As Integer = deFieldsEdit.FindField(input2)
                                Dim yFieldIdx As Integer = deFieldsEdit.FindField(input3)

                                Dim c1 As IClone = in_value

                                ' The output value is cloned before editing so that the unpacked
                                ' parameter value itself is not modified.
                                Dim spOutGpValue As IGPValue = c1.Clone()
                                Dim deFC As IDEFeatureClass = spOutGpValue
                                deFC.ShapeType = esriGeometryType.esriGeometryMultipoint
                                ' Example: position 3 names a field found in the schema and
                                ' position 4 names none, so the output gets HasZ True and HasM
                                ' False.
                                If Not xFieldIdx = -1 Then deFC.HasZ = True Else deFC.HasZ = False
                                If Not yFieldIdx = -1 Then deFC.HasM = True Else deFC.HasM = False

                                in_deTable = deFC
                                in_deTable.Fields = deFieldsEdit
                                spOutGpValue = in_deTable
                                ' Packing the edited description back into the parameter makes the
                                ' derived schema the output parameter's value.
                                gpUtilities.PackGPValue(spOutGpValue, param)
                            End If
                    End Select
                End If
            Next
            Return gpMessages
        Catch
            ' Any exception ends validation with one error that wraps Err.Description between two
            ' resource strings, keeping the earlier messages.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the seven parameters by position, checks overwrite and licensing before anything is
    ''' changed on disk, then builds the multipoint output while updating a progress dialog.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim inputFeatsFC As IFeatureClass = Nothing
        Dim text As String = String.Empty
        Dim bProgressOpen As Boolean = False
        Try
            ' The runtime values are read from paramvalues, so the template held in
            ' m_parameterInfo stays as Validate built it.
            Dim input0 As IGPParameter = paramvalues.Element(0)
            in_value = input0.Value
            Dim queryFilter As IQueryFilter
            Dim outputFC As String
            Dim msgShown As Boolean
            ' Values may arrive as variables, so each read unpacks them before use; the same
            ' pattern repeats for every position below.
            If TypeOf in_value Is IGPVariable Then
                in_value = gpUtilities.UnpackGPValue(in_value)
            End If
            queryFilter = Nothing
            ' Decoding fills inputFeatsFC and queryFilter by reference; the filter is not used
            ' afterwards.
            gpUtilities.DecodeFeatureLayer(in_value, inputFeatsFC, queryFilter)

            input0 = paramvalues.Element(1)
            in_value = input0.Value
            If TypeOf in_value Is IGPVariable Then
                in_value = gpUtilities.UnpackGPValue(in_value)
            End If
            outputFC = in_value.GetAsText()

            Dim pBEditor As IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning only when the environment allows
            ' overwriting. Otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' The existing output is only remembered here; deletion waits until the licence checks
            ' below have passed.
            If gpUtilities.Exists(in_value) Then
                If pBEditor.OverwriteOutput = True Then
                    pOutVal = in_value
                Else
                    message.AddError(2, outputFC & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            input0 = paramvalues.Element(2)
            in_value = input0.Value
            If TypeOf in_value Is IGPVariable Then
                in_value = gpUtilities.UnpackGPValue(in_value)
            End If
            ' Position 2 is read as plain text and passed unchanged as the builder's third
            ' argument.
            text = in_value.GetAsText()

            input0 = paramvalues.Element(3)
            in_value = input0.Value
            If TypeOf in_value Is IGPVariable Then
                in_value = gpUtilities.UnpackGPValue(in_value)
            End If
            Dim XFN As String = in_value.GetAsText
            ' If position 3 names a geometry field of the input, a fixed resource name replaces
            ' it; other names, including names not found, are passed through as typed.
            Dim inputCoordPos As Integer = inputFeatsFC.FindField(XFN)
            If Not (inputCoordPos = -1) Then
                Dim inputF As IField = inputFeatsFC.Fields.Field(inputCoordPos)
                If inputF.Type = esriFieldType.esriFieldTypeGeometry Then
                    XFN = ResourceLoader.GetString(84061)

                End If
            End If

            input0 = paramvalues.Element(4)
            in_value = input0.Value
            If TypeOf in_value Is IGPVariable Then
                in_value = gpUtilities.UnpackGPValue(in_value)
            End If
            Dim YFN As String = in_value.GetAsText()
            ' Same substitution as for XFN, applied to the position 4 field name.
            Dim inputCoordPosy As Integer = inputFeatsFC.FindField(YFN)
            If Not (inputCoordPosy = -1) Then
                Dim inputF As IField = inputFeatsFC.Fields.Field(inputCoordPosy)
                If inputF.Type = esriFieldType.esriFieldTypeGeometry Then
                    YFN = ResourceLoader.GetString(84061)
                End If
            End If

            input0 = paramvalues.Element(5)
            in_value = input0.Value
            If TypeOf in_value Is IGPVariable Then
                in_value = gpUtilities.UnpackGPValue(in_value)
            End If
            ' Positions 5 and 6 are passed as text without a field type check.
            Dim ZFN As String = in_value.GetAsText()

            input0 = paramvalues.Element(6)
            in_value = input0.Value
            If TypeOf in_value Is IGPVariable Then
                in_value = gpUtilities.UnpackGPValue(in_value)
            End If
            Dim SIDFN As String = in_value.GetAsText()

            ' The run stops with a message unless this sum of table entries equals 10. An
            ' existing output is deleted only after both licence checks have passed.
            Dim curLicenseLevel As Integer = (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9))
            If curLicenseLevel <> 10 Then
                msgShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A second, session-level product check must also pass; its failure shows the same
            ' message and exits without touching the output.
            If Not KeyTable.IsBasicInSession(KeyTable.GetCurrentProduct()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Reaching this point means overwriting was allowed and both licence checks passed, so
            ' the old output is deleted with a warning.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFC & ResourceLoader.GetString(153542))
                gpUtilities.Delete(pOutVal)
            End If

            Dim retString As String = ResourceLoader.GetString(155425)
            Dim strRetName As String = DisplayName
            Dim customMsg As String = ResourceLoader.GetString(155480)
            ' bProgressOpen is set right after opening progress so that the Catch block knows
            ' whether a closing update is needed.
            DialogHelper.UpdateMessage(customMsg, strRetName, True)
            bProgressOpen = True

            ' The argument order differs from the parameter order: ZFN (position 5) comes before a
            ' fixed resource string, then XFN, YFN and SIDFN.
            Dim pMultipointFC As IFeatureClass = FeatureClassBuilder2.PointToMultiPoint(inputFeatsFC, outputFC, text, ZFN, ResourceLoader.GetString(54208), XFN, YFN, SIDFN)

            ' A Nothing result is treated as failure: an error message, then a failure update and
            ' the closing update, with no exception raised.
            If pMultipointFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & strRetName & retString)
                DialogHelper.UpdateMessage(ResourceLoader.GetString(54021), strRetName, True)
                DialogHelper.UpdateMessage(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' On success a completion update is followed by the same closing update used on the
            ' failure path.
            DialogHelper.UpdateMessage(ResourceLoader.GetString(54127), strRetName, True)
            DialogHelper.UpdateMessage(ResourceLoader.GetString(54036), "", False)
        Catch
            ' Any exception is reported as a single error; only the final update is sent when the
            ' progress was opened.
            message.AddError(2, ResourceLoader.GetString(162212) & Err.Description)
            If bProgressOpen Then DialogHelper.UpdateMessage(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

#End Region
End Class
End Namespace
