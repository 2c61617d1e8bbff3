' Implements a geoprocessing tool that builds a new feature class from an input feature layer and
' a user-chosen list of fields, using FieldHelper.OrderFields. ParameterInfo declares three
' parameters in a fixed order: the input layer, the output feature class and a field value table.
' Validate and Execute both read them by index 0, 1 and 2, so that order must stay the same in all
' three members. Validate prunes bad entries from the field list and writes a preview schema into
' the output parameter. Execute removes duplicate names from the list, runs the product checks and
' then creates the output.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports App


Namespace JalneVik


    ''' <summary>
    ''' The geoprocessing framework drives this class: it reads ParameterInfo, calls Validate as the
    ''' user edits values, and calls Execute to run the tool.
    ''' </summary>
    Public Class LORBEVANOrderFields

        Implements IGPFunction
        Implements IGPToolBackground


        ''' <summary>
        ''' Shared helper used for unpacking, packing, decoding, existence checks and deletion of
        ''' parameter values.
        ''' </summary>
        Private m_Utils As GPUtilities
        ''' <summary>
        ''' Scratch field reused in turn for each parameter value in both Validate and Execute, so
        ''' its contents depend on whichever parameter was handled last.
        ''' </summary>
        Private m_inputDEFeatureClass As IGPValue
        ''' <summary>
        ''' Parameter definitions cached on the first Validate call, so ParameterInfo is built once
        ''' per instance rather than on every validation.
        ''' </summary>
        Private m_paramvalues As IArray

        Public Sub New()
            m_Utils = New GPUtilities
        End Sub

        ''' <summary>
        ''' The getter asks NativeMethods every time; the setter stores nothing, so an assigned
        ''' value has no effect.
        ''' </summary>
        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                Return NativeMethods.CanRunInBackground()
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return ResourceLoader.GetString(20715)
            End Get
        End Property

        Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                Return NameFactory.GetName(50)
            End Get
        End Property

        Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1091
            End Get
        End Property
        Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property

        Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(167802)
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                Return ResourceLoader.GetString(3617)
            End Get
        End Property

        Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' No custom renderer is supplied for any parameter.
        ''' </summary>
        Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing

        End Function

        Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Licensing is decided entirely by KeyTable.
            Return KeyTable.IsLicensed()
        End Function

        ''' <summary>
        ''' Builds the three parameter definitions; if anything throws while building them, the
        ''' property returns Nothing instead of a partial array.
        ''' </summary>
        Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                Try
                    ' Custom control UID attached to the field-list parameter below.
                    Dim inputFieldCustomDataType As New UIDClass With {.Value = ResourceLoader.GetString(158667)}

                    Dim [paramArray] As IArray = New ArrayClass
                    'Input Feature Layer
                    Dim inputfeaturelayer As IGPParameterEdit = New GPParameter
                    With inputfeaturelayer
                        .DataType = New GPFeatureLayerType
                        .Value = New GPFeatureLayer
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceLoader.GetString(153949)
                        .Name = ResourceLoader.GetString(153976)
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    ' Index 0: Validate and Execute read the input layer at this position.
                    [paramArray].Add(inputfeaturelayer)

                    'Output Feature Class
                    Dim outputFeatureClass As IGPParameterEdit = New GPParameter
                    With outputFeatureClass
                        .DataType = New DEFeatureClassType
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = ResourceLoader.GetString(154003)
                        .Enabled = True
                        .Name = ResourceLoader.GetString(154044)
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    ' Index 1: the output feature class, which Validate overwrites with a preview
                    ' schema and Execute checks for existence.
                    [paramArray].Add(outputFeatureClass)

                    'FieldsList
                    Dim fieldList As IGPParameterEdit = New GPParameter
                    With fieldList
                        ' The single column of the value table holds field names, so each record
                        ' is one field chosen by the user.
                        Dim fieldColumnDataType As New UIDClass With {.Value = ResourceLoader.GetString(152444)}
                        Dim fieldtype As New FieldType
                        Dim dt As New GPValueTableType

                        dt.AddDataType(fieldtype, ResourceLoader.GetString(75831), 10, fieldColumnDataType)

                        .DataType = dt
                        Dim defaultvaluetable As IGPValueTable = New GPValueTable
                        ' The default table gets the same single field column, so a fresh
                        ' parameter starts with an empty one-column list.
                        defaultvaluetable.AddDataType(fieldtype)
                        .Value = defaultvaluetable
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceLoader.GetString(167843)
                        .Enabled = True
                        ' The dependency key is the same resource string used as the input
                        ' parameter's Name, so the field picker is filled from the input layer's
                        ' fields.
                        .AddDependency(ResourceLoader.GetString(153976))
                        .Name = ResourceLoader.GetString(167870)
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                        .ControlCLSID = inputFieldCustomDataType
                    End With
                    ' Index 2: the field list that Validate prunes and Execute reads.
                    [paramArray].Add(fieldList)

                    Return [paramArray]
                Catch
                    Return Nothing
                End Try
            End Get

        End Property

        ''' <summary>
        ''' Runs the framework's standard checks first, then the custom pass below, and returns all
        ''' messages; any exception becomes one generic error instead of escaping.
        ''' </summary>
        Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim validateMsgs As IGPMessages = New GPMessagesClass()
            Try
                NativeMethods.EnsureInitialized()

                ''Internally parsed Validate code, update if necessary
                If (m_paramvalues Is Nothing) Then m_paramvalues = Me.ParameterInfo
                ' InternalValidate produces one message per parameter, which is why GetMessage(i)
                ' and ReplaceError(i, ...) below can be indexed by the same i.
                validateMsgs = m_Utils.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

                'Custom Validate code goes here
                'Parameter order is defined by how the paramaters are added into the 'paramvalues' array above
                'UnpackGPValue converts the IGPValue object's Value property from IVariantArray to the appropriate data type

                For i = 0 To m_paramvalues.Count - 1

                    Dim parameter As IGPParameter = m_paramvalues.Element(i)
                    Dim inputValue As IGPParameter = paramvalues.Element(i)
                    Dim message As IGPMessage
                    ' Each parameter value is unpacked into the shared field; empty values skip
                    ' all custom checks for that index.
                    m_inputDEFeatureClass = m_Utils.UnpackGPValue(inputValue)
                    message = validateMsgs.GetMessage(i)

                    If Not m_inputDEFeatureClass.IsEmpty Then
                        If i = 0 Then ' input layer

                            ' The input text is quoted only if the input exists and the text
                            ' contains the given substring; the result is not used further in this
                            ' branch.
                            If m_Utils.Exists(m_inputDEFeatureClass) Then
                                Dim inputText As String = m_inputDEFeatureClass.GetAsText
                                If inputText.Contains(ResourceLoader.GetString(53818)) Then
                                    inputText = PathNormalizer.AddQuotesIfRequired(inputText)

                                End If
                            End If

                        ElseIf i = 1 Then ' output layer
                            Dim outText As String = m_inputDEFeatureClass.GetAsText
                            If outText.Contains(ResourceLoader.GetString(53818)) Then
                                outText = PathNormalizer.AddQuotesIfRequired(outText)
                            End If
                            ' Output name derived here is not read again; the i = 2 branch derives
                            ' it a second time from the same parameter.
                            Dim outWs As String = FieldHelper.GetFCName(outText)


                        ElseIf i = 2 Then ' Added Fields list


                            ' The field-list branch also needs the input layer and the output
                            ' parameter, so it reads indexes 0 and 1 directly from the incoming
                            ' values.
                            Dim inputGPParameter As IGPParameter = paramvalues.Element(0)
                            Dim inLayer As IGPValue

                            Dim inputGPParameterCC As IGPParameter = paramvalues.Element(1)
                            Dim outputLayerCC As IGPValue

                            inLayer = m_Utils.UnpackGPValue(inputGPParameter)
                            outputLayerCC = m_Utils.UnpackGPValue(inputGPParameterCC)

                            Dim outTxt As String = outputLayerCC.GetAsText
                            If outTxt.Contains(ResourceLoader.GetString(53818)) Then
                                outTxt = PathNormalizer.AddQuotesIfRequired(outTxt)

                            End If
                            Dim outName As String = FieldHelper.GetFCName(outTxt)

                            ' If the input cannot be decoded as a table there is no schema to work
                            ' from, and the whole custom pass ends.
                            Dim det As IDETable = m_Utils.DecodeDETable((inLayer))
                            If det Is Nothing Then
                                Exit For
                            End If
                            Dim inputFC As IDEFeatureClass = det
                            Dim inputfields As IFieldsEdit = det.Fields
                            Dim c As IClone
                            c = inputfields
                            Dim fields As IFieldsEdit
                            ' The fields are cloned so that building the preview schema never
                            ' changes the input's own field collection.
                            fields = c.Clone()

                            'Update List

                            Dim inputVals As IGPValueTable = m_inputDEFeatureClass
                            Dim current As New Dictionary(Of String, String)
                            Dim listFieldValue As IGPValue
                            ' Scans the list in order, with current collecting accepted names. It
                            ' removes the first record that names an unknown field, a geometry
                            ' field, a non-editable field or a name already seen, then stops
                            ' scanning. For example, list A, B, A removes record 2, and a later
                            ' bad record is only caught on the next validation pass.
                            For j = 0 To inputVals.RecordCount - 1

                                listFieldValue = inputVals.GetValue(j, 0)
                                If Not listFieldValue.IsEmpty Then
                                    Dim addedField As String = listFieldValue.GetAsText
                                    Dim index As Integer = fields.FindField(addedField)
                                    If index <> -1 Then
                                        Dim fd As IField = fields.Field(index)
                                        If fd.Type <> esriFieldType.esriFieldTypeGeometry Then
                                            If fd.Editable Then
                                                If current.ContainsKey(addedField) Then
                                                    inputVals.RemoveRecord(j)
                                                    Exit For
                                                Else
                                                    current.Add(addedField, "")
                                                End If
                                            Else
                                                inputVals.RemoveRecord(j)
                                                Exit For
                                            End If
                                        Else
                                            inputVals.RemoveRecord(j)
                                            Exit For
                                        End If

                                    Else
                                        inputVals.RemoveRecord(j)
                                        Exit For
                                    End If
                                End If


                            Next


                            ' Builds the preview field set in the input's field order, not list
                            ' order. For example, input fields Shape, A, B, C with list C, A give
                            ' A, C, and Shape is dropped as geometry.
                            Dim filteredFields As IFieldsEdit = New FieldsClass
                            If Not fields Is Nothing Then

                                For j = 0 To fields.FieldCount - 1

                                    Dim fd As IField = fields.Field(j)
                                    If fd.Type <> esriFieldType.esriFieldTypeGeometry Then
                                        If fd.Editable Then
                                            Dim fdname = fd.Name
                                            If current.ContainsKey(fdname) Then
                                                filteredFields.AddField(fd)
                                            End If
                                        End If
                                    End If
                                Next
                            End If


                            Dim tempFeatClass As IDEFeatureClass
                            Dim newFields As IFields = Nothing
                            ' The derived output name picks the adjustment: one value goes through
                            ' EditTable, two others through EditFeatureClass, and any other value
                            ' marks the field-list parameter with an error and ends the pass.
                            If outName = ResourceLoader.GetString(62093) Then

                                Dim tempFields As IFields = filteredFields
                                Dim tempFieldsEdit As Dictionary(Of String, String) = Nothing

                                newFields = FieldHelper.EditTable(tempFields, tempFieldsEdit)

                            ElseIf outName = ResourceLoader.GetString(66182) Or outName = ResourceLoader.GetString(62112) Then

                                Dim tempFields As IFields = filteredFields
                                newFields = FieldHelper.EditFeatureClass(tempFields)

                            Else

                                validateMsgs.ReplaceError(i, 2, parameter.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If


                            ' If the helper returns Nothing, the cloned input fields are kept
                            ' instead of the filtered set.
                            If Not newFields Is Nothing Then
                                fields = newFields
                            End If


                            c = outputLayerCC
                            ' The output value is cloned before its shape type and fields are set,
                            ' so the value read from the parameter is not changed in place.
                            outputLayerCC = c.Clone()


                            tempFeatClass = outputLayerCC
                            ' The preview output takes the input's geometry type so the derived
                            ' schema matches the source.
                            tempFeatClass.ShapeType = inputFC.ShapeType

                            det = tempFeatClass
                            det.Fields = fields

                            outputLayerCC = det

                            ' Writing the edited clone back into parameter 1 is what makes the
                            ' preview schema visible to the framework.
                            m_Utils.PackGPValue(outputLayerCC, inputGPParameterCC)
                        End If
                    End If
                Next
            Catch
                validateMsgs.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            End Try
            '   ''Return any messages generated during validation
            Return validateMsgs

        End Function

        ''' <summary>
        ''' Reads the three parameters by index, checks the output against the overwrite setting,
        ''' deduplicates the field list, runs the product checks, and only then deletes an existing
        ''' output and calls OrderFields.
        ''' </summary>
        Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim fc As IFeatureClass = Nothing

            ' Set only after the first dialog call, so the Catch block repeats the final
            ' ShowMessage call only when the earlier one has run.
            Dim bProgressOpen As Boolean = False
            Try


                Dim m_paramvalues As IArray = paramvalues

                Dim parameter As IGPParameter

                parameter = m_paramvalues.Element(0)
                m_inputDEFeatureClass = parameter.Value

                Dim dummy As IQueryFilter = Nothing
                If TypeOf m_inputDEFeatureClass Is IGPVariable Then
                    m_inputDEFeatureClass = m_Utils.UnpackGPValue(m_inputDEFeatureClass)
                End If
                ' DecodeFeatureLayer fills fc through its ByRef argument; the query filter it
                ' returns is not used.
                m_Utils.DecodeFeatureLayer(m_inputDEFeatureClass, fc, dummy)

                parameter = m_paramvalues.Element(1)
                m_inputDEFeatureClass = parameter.Value
                If TypeOf m_inputDEFeatureClass Is IGPVariable Then
                    m_inputDEFeatureClass = m_Utils.UnpackGPValue(m_inputDEFeatureClass)
                End If
                Dim outName As String = m_inputDEFeatureClass.GetAsText
                Dim p As IGeoProcessorSettings = envMgr
                Dim pOutVal As IGPValue = Nothing
                ' An existing output is kept for deletion later if overwrite is on; otherwise the
                ' tool reports an error and stops before doing any work.
                If m_Utils.Exists(m_inputDEFeatureClass) Then
                    If p.OverwriteOutput = True Then
                        pOutVal = m_inputDEFeatureClass

                    Else
                        message.AddError(2, outName & ResourceLoader.GetString(153605))
                        Exit Sub
                    End If
                End If


                parameter = m_paramvalues.Element(2)
                m_inputDEFeatureClass = parameter.Value
                If TypeOf m_inputDEFeatureClass Is IGPVariable Then
                    m_inputDEFeatureClass = m_Utils.UnpackGPValue(m_inputDEFeatureClass)
                End If


                'Update List

                Dim inputValsList As New List(Of String)
                Dim inputVals As IGPValueTable = m_inputDEFeatureClass
                Dim newFieldValue As IGPValue
                ' Keeps the first occurrence of each non-empty name in list order. For example, C,
                ' A, C becomes C, A.
                For i = 0 To inputVals.RecordCount - 1

                    newFieldValue = inputVals.GetValue(i, 0)
                    If Not newFieldValue.IsEmpty Then
                        Dim addedField As String = newFieldValue.GetAsText
                        If Not inputValsList.Contains(addedField) Then
                            inputValsList.Add(addedField)
                        End If
                    End If


                Next

                ' If this lookup check or the key check below fails, the tool only writes to the
                ' error log and returns, adding no geoprocessing message.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                    Dim successLog As Boolean = NativeMethods.WriteToErrorLog(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                If Not KeyTable.CheckKey(KeyTable.GetProductKey()) Then
                    Dim successLog As Boolean = NativeMethods.WriteToErrorLog(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' Deletion happens only after both checks pass, so a failed check leaves an
                ' existing output untouched.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(outName & ResourceLoader.GetString(153542))
                    m_Utils.Delete(pOutVal)
                End If

                Dim toolCanceled As String = ResourceLoader.GetString(155425)
                Dim title As String = DisplayName
                Dim result As Boolean = DialogHelper.ShowMessage(ResourceLoader.GetString(155480), title, True)
                bProgressOpen = True

                ' OrderFields receives the source feature class, the output text and the
                ' deduplicated names; a Nothing result is treated as failure.
                Dim newf As IFeatureClass = FieldHelper.OrderFields(fc, outName, inputValsList)

                ' Failure adds a tool error that includes the display name, then runs the same
                ' closing dialog sequence as success but with a different first message.
                If newf Is Nothing Then
                    message.AddError(2, ResourceLoader.GetString(153836) & title & toolCanceled)
                    Dim res1 As Boolean = DialogHelper.ShowMessage(ResourceLoader.GetString(54021), title, True)
                    Dim res2 As Boolean = DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                    Exit Sub

                Else

                    DialogHelper.ShowMessage(ResourceLoader.GetString(54127), title, True)
                    DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
                End If

            Catch
                ' Any exception is turned into a tool error carrying the exception text.
                message.AddError(2, ResourceLoader.GetString(160065) & Err.Description)
                If bProgressOpen Then DialogHelper.ShowMessage(ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub

    End Class
End Namespace
