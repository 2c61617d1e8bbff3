' Defines a geoprocessing tool. It takes an input feature layer, an output feature class and an
' optional table that pairs field names with merge rules, and produces the output through
' App.FeatureExporter.ETCSExplodeMultiPart. The framework gets the three parameters from
' parameterInfo and calls validate on each edit; validate derives the output schema from the input
' fields and trims and normalizes the rule table. execute reads the same parameters by index (0
' input, 1 output, 2 rule table) and builds a field-to-rule dictionary that defaults to keep. It
' then runs two checks, deletes any existing output it may overwrite and calls the exporter
' between progress updates. validate and execute share m_ParamValue and m_GPUtilities, and both
' depend on the parameter order set in parameterInfo.
Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the framework can ask
''' whether the tool may run in the background.
''' </summary>
Public Class LORBEVANExplodeMultiPart
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground

#Region "Private variables"
    ''' <summary>
    ''' Holds the parameter value unpacked most recently. Each validate loop pass and each parameter
    ''' read in execute overwrites it, so read it only right after the assignment that fills it.
    ''' </summary>
    Private m_ParamValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Starts as Nothing and is filled by validate on its first call. If parameterInfo fails it
    ''' stays Nothing, and the next validate builds it again.
    ''' </summary>
    Private m_ParamTemplate As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One GPUtilities instance, created with the object and reused for every unpack, pack,
    ''' validate, exists, delete and decode call in both validate and execute.
    ''' </summary>
    Private m_GPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
#End Region

#Region "IGPFunction Properties"
    ''' <summary>
    ''' The getter returns whatever ETRuntimeSwitch reports. The setter discards its value, so the
    ''' framework cannot change the answer.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return App.NativeMethods.ETRuntimeSwitch()
        End Get

        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Looked up by key in the ETFNEnv(3) table. execute also reads this property as the title for
    ''' its progress updates.
    ''' </summary>
    Private ReadOnly Property displayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return JalneVik.ModuleConstantEnv.ETFNEnv(3)("ET_ExplodeMultiPart")
        End Get
    End Property

    Private ReadOnly Property fullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' Taken from a fixed slot of App.NameFactory.GPToolArray. DirectCast throws if that
            ' element does not implement IName.
            Return DirectCast(App.NameFactory.GPToolArray(105), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property helpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1053
        End Get
    End Property

    Private ReadOnly Property helpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help PDF is expected next to the running assembly, in
            ' My.Application.Info.DirectoryPath. Its existence is not checked here.
            Return My.Application.Info.DirectoryPath & "\Explode Multi Part.pdf"
        End Get
    End Property

    Private ReadOnly Property metadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ETExplodeMultiPart.xml"
        End Get
    End Property

    Private ReadOnly Property name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' A fixed literal, unlike the display name, which comes from the ETFNEnv lookup.
            Return "ET_ExplodeMultiPart"
        End Get
    End Property

    ''' <summary>
    ''' Returns whatever App.KeyTable.ETIsLicensed reports.
    ''' </summary>
    Private Function isLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim dpg As Boolean = App.KeyTable.ETIsLicensed()
        Return dpg
    End Function

    Private ReadOnly Property dialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied.
            Return Nothing
        End Get
    End Property

    Private Function getRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function
#End Region

#Region "GP Parameters"
    ''' <summary>
    ''' Builds a new array of three parameters on every call. validate and execute reach them by
    ''' position: 0 is the input layer, 1 the output feature class and 2 the field rule table.
    ''' Reordering them here breaks both methods.
    ''' </summary>
    Private ReadOnly Property parameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim tableControlUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            Try
                ' The field-map parameter uses this UID as its ControlCLSID, which picks the
                ' control used to edit that parameter's rows.
                tableControlUID.Value = "TableControl"

                Dim gpParameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim param As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit

                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                param.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                ' Starts with an empty feature-layer value. validate skips empty values, so
                ' nothing is derived until the user picks a layer.
                param.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = JalneVik.ModuleConstantEnv.ETFNEnv(10)("InputFeatures")
                ' The field-map parameter's AddDependency uses this same lookup key, so the two
                ' must stay in step.
                param.Name = JalneVik.ModuleConstantEnv.ETFNEnv(10)("InputFeatures")
                param.Enabled = True
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                gpParameters.Add(param)

                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                param.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                param.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                ' Output direction. validate fills this parameter's schema (shape type and fields)
                ' at index 1.
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = JalneVik.ModuleConstantEnv.ETFNEnv(10)("OutputFeatures")
                param.Enabled = True
                param.Name = JalneVik.ModuleConstantEnv.ETFNEnv(10)("OutputFeatures")
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                gpParameters.Add(param)

                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Dim fieldMapUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
                ' The same UID is passed to both value-table columns below.
                fieldMapUID.Value = JalneVik.ModuleConstantEnv.ETFNEnv(10)("FieldMap")

                ' Coded values for the rule column. Each code is also its own label, so the values
                ' stored in the table match what validate and execute compare against.
                Dim mergeRuleDomain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                mergeRuleDomain.AddStringCode(JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep"), JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep"))
                mergeRuleDomain.AddStringCode(JalneVik.ModuleConstantEnv.ETFNEnv(11)("alpha"), JalneVik.ModuleConstantEnv.ETFNEnv(11)("alpha"))
                mergeRuleDomain.AddStringCode(JalneVik.ModuleConstantEnv.ETFNEnv(11)("sum"), JalneVik.ModuleConstantEnv.ETFNEnv(11)("sum"))

                Dim fieldTypeDomain As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                fieldTypeDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                fieldTypeDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                fieldTypeDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                fieldTypeDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                fieldTypeDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                fieldTypeDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)

                Dim fieldDomain As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)

                ' Attaches the field-type domain and the merge-rule domain to the field-map
                ' parameter as one composite domain.
                Dim compositeDomain As ESRI.ArcGIS.Geoprocessing.IGPCompositeDomain = New ESRI.ArcGIS.Geoprocessing.GPCompositeDomain
                compositeDomain.AddDomain(DirectCast(fieldTypeDomain, ESRI.ArcGIS.Geodatabase.IGPDomain))
                compositeDomain.AddDomain(DirectCast(mergeRuleDomain, ESRI.ArcGIS.Geodatabase.IGPDomain))

                Dim valueTableType As ESRI.ArcGIS.Geoprocessing.IGPValueTableType = New ESRI.ArcGIS.Geoprocessing.GPValueTableType
                Dim fieldNameType As ESRI.ArcGIS.Geodatabase.IGPDataType = New ESRI.ArcGIS.Geodatabase.FieldType
                ' Column 0 holds a field and column 1 a merge-rule string. validate and execute
                ' read them with GetValue(row, 0) and GetValue(row, 1).
                valueTableType.AddDataType(fieldNameType, JalneVik.ModuleConstantEnv.ETFNEnv(1)("NameCapital") _
                , 10, fieldMapUID)
                Dim mergeRuleType As ESRI.ArcGIS.Geodatabase.IGPDataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                valueTableType.AddDataType(mergeRuleType, JalneVik.ModuleConstantEnv.ETFNEnv(10)("MergeRule") _
                , 10, fieldMapUID)

                param.DataType = DirectCast(valueTableType, ESRI.ArcGIS.Geodatabase.IGPDataType)

                ' The starting value table must declare the same column types, in the same order,
                ' as the value table type above.
                Dim valueTable As ESRI.ArcGIS.Geoprocessing.IGPValueTable = New ESRI.ArcGIS.Geoprocessing.GPValueTable
                valueTable.AddDataType(fieldNameType)
                valueTable.AddDataType(mergeRuleType)

                param.Value = DirectCast(valueTable, ESRI.ArcGIS.Geodatabase.IGPValue)
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = JalneVik.ModuleConstantEnv.ETFNEnv(10)("FieldMap")
                param.Enabled = True
                ' Links this parameter by name to the input-features parameter. The key must equal
                ' the Name set on parameter 0.
                param.AddDependency(JalneVik.ModuleConstantEnv.ETFNEnv(10)("InputFeatures"))
                param.Name = JalneVik.ModuleConstantEnv.ETFNEnv(10)("FieldMap")
                ' Optional. If it is left empty, execute falls back to keep for every editable
                ' input field.
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                param.ControlCLSID = tableControlUID
                param.Domain = DirectCast(compositeDomain, ESRI.ArcGIS.Geodatabase.IGPDomain)
                gpParameters.Add(param)

                Return gpParameters
            Catch
                ' A Nothing result makes the later m_ParamTemplate.Count in validate throw. The exception
                ' lands in validate's Catch, so the user gets a parameter error rather than a
                ' crash.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' First runs the framework's internal validation, then runs checks per parameter. At index 1
    ''' it derives the output schema from the input fields and a mode looked up from the output
    ''' path. At index 2 it removes unusable rule rows and rewrites rules that don't fit the field
    ''' type. Any exception, including one from a Nothing template, goes to the Catch, which returns
    ''' a generic parameter error.
    ''' </summary>
    Private Function validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim resultMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try

            ' Runs before any other check. If it throws, the Catch reports invalid parameters.
            App.NativeMethods.ETSingleTokenRuntime()
            ' The parameter template is built once and cached in m_ParamTemplate for later validate calls.
            If m_ParamTemplate Is Nothing Then
                m_ParamTemplate = Me.parameterInfo()
            End If
            ' InternalValidate returns one message per parameter, in parameter order. GetMessage,
            ' ReplaceError and ReplaceMessage below use paramIndex as that index.
            resultMessages = Me.m_GPUtilities.InternalValidate(m_ParamTemplate, paramvalues, updateValues, True, envMgr)
            Dim paramIndex As Integer

            ' The bound comes from the template, and paramvalues is assumed to have the same
            ' length and order. If it has fewer elements, Element throws and control goes to the
            ' Catch.
            For paramIndex = 0 To m_ParamTemplate.Count - 1

                Dim templateParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = DirectCast(m_ParamTemplate.Element(paramIndex), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                Dim valueParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = DirectCast(paramvalues.Element(paramIndex), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                ' m_ParamValue is shared class state. On the paramIndex = 2 pass it holds the field merge table
                ' that is cast below.
                m_ParamValue = m_GPUtilities.UnpackGPValue(valueParam)
                Dim paramMessage As ESRI.ArcGIS.Geodatabase.IGPMessage = resultMessages.GetMessage(paramIndex)

                ' Empty values skip every check, so an unset output or rule table is left as the
                ' framework validated it.
                If Not m_ParamValue.IsEmpty Then
                    If paramIndex = 0 Then
                        If m_GPUtilities.Exists(m_ParamValue) Then
                            Dim pathText As String = m_ParamValue.GetAsText
                            If pathText.Contains("\") Then
                                pathText = App.PathNormalizer.getDirectoryName(pathText)
                            End If
                        End If
                    ElseIf paramIndex = 1 Then
                        ' Only a path containing a backslash is passed through getDirectoryName. A
                        ' bare name goes to LORBEVANGetName unchanged.
                        Dim pathText As String = m_ParamValue.GetAsText
                        If pathText.Contains("\") Then
                            pathText = App.PathNormalizer.getDirectoryName(pathText)
                        End If
                        ' An empty result means no schema work on the output in this pass.
                        Dim schemaMode As String = App.FieldHelper.LORBEVANGetName(pathText)
                        If schemaMode <> String.Empty Then

                            Dim inputParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = DirectCast(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                            Dim inputValue As ESRI.ArcGIS.Geodatabase.IGPValue = m_GPUtilities.UnpackGPValue(inputParam)
                            Dim deTable As ESRI.ArcGIS.Geodatabase.IDETable = m_GPUtilities.DecodeDETable(inputValue)
                            ' Exit For leaves the whole parameter loop, so the rule table is not
                            ' checked in this pass either. The messages gathered so far are still
                            ' returned.
                            If deTable Is Nothing Then Exit For
                            Dim inputDEFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = DirectCast(deTable, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                            Dim inputFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = DirectCast(deTable.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            Dim cloneable As ESRI.ArcGIS.esriSystem.IClone = DirectCast(inputFields, ESRI.ArcGIS.esriSystem.IClone)
                            ' Works on a clone so that editing the output schema never changes the
                            ' input layer's Fields object.
                            Dim outFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = DirectCast(cloneable.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            Dim newFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                            ' A keep mode copies the fields. An alpha or drop mode first checks
                            ' primary keys and then removes fields. Any other mode puts an error
                            ' on the output parameter and stops the loop.
                            If schemaMode = JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep") Then
                                newFields = App.FieldHelper.CopyFieldsToEdit(DirectCast(outFields, ESRI.ArcGIS.Geodatabase.IFields), Nothing)
                            ElseIf schemaMode = JalneVik.ModuleConstantEnv.ETFNEnv(11)("alpha") Or schemaMode = JalneVik.ModuleConstantEnv.ETFNEnv(11)("drop") Then
                                Dim dnf As Boolean = True
                                ' DatasetPrimaryKeyList sets dnf by reference. The error appears
                                ' only when the call returns True and dnf comes back False.
                                If App.FieldHelper.DatasetPrimaryKeyList(pathText, dnf) = True Then
                                    If dnf = False Then
                                        ' Replaces the output parameter's message with a
                                        ' severity-2 error made of its display name and the
                                        ' looked-up text.
                                        resultMessages.ReplaceError(paramIndex, 2, templateParam.DisplayName & JalneVik.ModuleConstantEnv.ETFNEnv(11)("DALmsg"))
                                        Exit For
                                    End If
                                End If
                                newFields = App.FieldHelper.RemovedFromFieldsEdit(DirectCast(outFields, ESRI.ArcGIS.Geodatabase.IFields))
                            Else
                                resultMessages.ReplaceError(paramIndex, 2, templateParam.DisplayName & JalneVik.ModuleConstantEnv.ETFNEnv(11)("mrValue"))
                                Exit For
                            End If
                            ' If a helper returns Nothing, the unedited clone of the input fields
                            ' is used.
                            If Not newFields Is Nothing Then
                                outFields = DirectCast(newFields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            End If
                            ' ORIG_FID is added as an integer field only when it is absent, so
                            ' repeated validate calls never add it twice.
                            Dim origFidIndex As Integer = outFields.FindField("ORIG_FID")
                            If origFidIndex = -1 Then
                                Dim origFidField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                origFidField.Name = "ORIG_FID"
                                origFidField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                outFields.AddField(DirectCast(origFidField, ESRI.ArcGIS.Geodatabase.IField))
                            End If
                            ' The output value is cloned before it is edited, so the parameter's
                            ' current value is not changed in place. The clone receives the
                            ' input's shape type and the new fields.
                            cloneable = DirectCast(m_ParamValue, ESRI.ArcGIS.esriSystem.IClone)
                            Dim outputValue As ESRI.ArcGIS.Geodatabase.IGPValue = DirectCast(cloneable.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
                            Dim outputDEFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = DirectCast(outputValue, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                            outputDEFeatureClass.ShapeType = inputDEFeatureClass.ShapeType
                            deTable = DirectCast(outputDEFeatureClass, ESRI.ArcGIS.Geodatabase.IDETable)
                            deTable.Fields = DirectCast(outFields, ESRI.ArcGIS.Geodatabase.IFields)
                            outputValue = DirectCast(deTable, ESRI.ArcGIS.Geodatabase.IGPValue)
                            ' Writes the derived value back into valueParam, an element of
                            ' paramvalues, so the caller sees the new output schema.
                            m_GPUtilities.PackGPValue(outputValue, valueParam)
                        End If

                    ElseIf paramIndex = 2 Then
                        ' Rereads the input and output parameters directly. At this point
                        ' m_ParamValue holds the rule table for this index.
                        Dim inputParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = DirectCast(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                        Dim outputParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = DirectCast(paramvalues.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                        Dim inputValue As ESRI.ArcGIS.Geodatabase.IGPValue = m_GPUtilities.UnpackGPValue(inputParam)
                        Dim outputValue As ESRI.ArcGIS.Geodatabase.IGPValue = m_GPUtilities.UnpackGPValue(outputParam)
                        Dim pathText As String = outputValue.GetAsText
                        If pathText.Contains("\") Then
                            pathText = App.PathNormalizer.getDirectoryName(pathText)
                        End If
                        Dim schemaMode As String = App.FieldHelper.LORBEVANGetName(pathText)
                        Dim deTable As ESRI.ArcGIS.Geodatabase.IDETable = m_GPUtilities.DecodeDETable(inputValue)
                        If deTable Is Nothing Then Exit For
                        Dim inputDEFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = DirectCast(deTable, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                        Dim inputFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = DirectCast(deTable.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        Dim cloneable As ESRI.ArcGIS.esriSystem.IClone = DirectCast(inputFields, ESRI.ArcGIS.esriSystem.IClone)
                        Dim outFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = DirectCast(cloneable.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        ' DirectCast throws if the value is not a value table, which sends control
                        ' to the Catch.
                        Dim fieldMapTable As ESRI.ArcGIS.Geoprocessing.IGPValueTable = DirectCast(m_ParamValue, ESRI.ArcGIS.Geoprocessing.IGPValueTable)

                        Dim ruleText As String = String.Empty
                        Dim row As Integer
                        ' Rows with an empty field name are skipped. A row is removed if its field
                        ' is absent from the input, is a geometry field, or is not editable. Any
                        ' other row has its rule checked against the field type.
                        For row = 0 To fieldMapTable.RecordCount - 1
                            Dim fieldNameValue As ESRI.ArcGIS.Geodatabase.IGPValue = fieldMapTable.GetValue(row, 0)
                            If Not fieldNameValue.IsEmpty Then
                                Dim fieldName As String = fieldNameValue.GetAsText
                                Dim fieldIndex As Integer = outFields.FindField(fieldName)
                                If Not fieldIndex = -1 Then
                                    Dim currentField As ESRI.ArcGIS.Geodatabase.IField = outFields.Field(fieldIndex)
                                    If Not currentField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                                        If Not currentField.Editable Then
                                            ' RemoveRecord shifts later rows up and lowers
                                            ' RecordCount while the loop bound stays fixed.
                                            ' Leaving after one removal keeps row from indexing
                                            ' past the shrunken table, so later rows go unchecked
                                            ' in this pass.
                                            fieldMapTable.RemoveRecord(row)
                                            Exit For
                                        End If
                                        Dim ruleValue As ESRI.ArcGIS.Geodatabase.IGPValue = fieldMapTable.GetValue(row, 1)
                                        Dim ruleString As ESRI.ArcGIS.Geoprocessing.IGPString = New ESRI.ArcGIS.Geoprocessing.GPString
                                        ' An empty rule is filled with keep, and this parameter's
                                        ' message text is replaced with an empty string.
                                        If ruleValue.IsEmpty Then
                                            ruleString.Value = JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep")
                                            fieldMapTable.SetValue(row, 1, DirectCast(ruleString, ESRI.ArcGIS.Geodatabase.IGPValue))
                                            resultMessages.ReplaceMessage(paramIndex, "")
                                        Else
                                            ruleText = ruleValue.GetAsText
                                            ' esriFieldType puts SmallInteger, Integer, Single and
                                            ' Double at 0 to 3, so this branch covers numeric
                                            ' fields. For example, an Integer field with alpha is
                                            ' rewritten to keep, and a String field with sum is
                                            ' also rewritten to keep.
                                            If currentField.Type <= ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble Then
                                                ' Numeric fields accept only keep or sum. Any other
                                                ' text is replaced with keep.
                                                If Not ruleText = JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep") And Not ruleText = JalneVik.ModuleConstantEnv.ETFNEnv(11)("sum") Then
                                                    ruleString.Value = JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep")
                                                    fieldMapTable.SetValue(row, 1, DirectCast(ruleString, ESRI.ArcGIS.Geodatabase.IGPValue))
                                                    resultMessages.ReplaceMessage(paramIndex, "")
                                                End If
                                            Else
                                                ' Non-numeric fields accept only keep or alpha.
                                                If Not ruleText = JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep") And Not ruleText = JalneVik.ModuleConstantEnv.ETFNEnv(11)("alpha") Then
                                                    ruleString.Value = JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep")
                                                    fieldMapTable.SetValue(row, 1, DirectCast(ruleString, ESRI.ArcGIS.Geodatabase.IGPValue))
                                                    resultMessages.ReplaceMessage(paramIndex, "")
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' A geometry field cannot take a merge rule, so its row is
                                        ' removed. As above, the loop then exits.
                                        fieldMapTable.RemoveRecord(row)
                                        Exit For
                                    End If
                                Else
                                    ' The named field does not exist in the input, so its row is
                                    ' removed.
                                    fieldMapTable.RemoveRecord(row)
                                    Exit For
                                End If
                            End If
                        Next row
                    End If
                End If
            Next paramIndex


            Return resultMessages
        Catch
            ' Adds a severity-2 error that wraps Err.Description between two looked-up texts and
            ' returns the messages gathered before the exception.
            resultMessages.AddError(2, JalneVik.ModuleConstantEnv.ETFNEnv(2)("InvalidParameters") & Err.Description & JalneVik.ModuleConstantEnv.ETFNEnv(2)("invprm"))
            Return resultMessages
        End Try
    End Function
#End Region

#Region "Execute Function"
    ''' <summary>
    ''' Reads the three parameters by index and stops if the output exists and overwriting is off.
    ''' It builds a field-to-rule dictionary, runs two checks, deletes the old output, opens
    ''' progress and calls the exporter. On success or failure it posts two status updates. Any
    ''' exception adds an error and closes progress if it was opened.
    ''' </summary>
    Private Sub execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        ' inputFC is declared outside the Try and stays Nothing if the input layer cannot be decoded.
        Dim inputFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        ' Tells the Catch whether a progress update was opened and must be closed.
        Dim bProgressOpen As Boolean = False
        Try
            Dim gpParams As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim gpParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
            Dim fieldMapTable As ESRI.ArcGIS.Geoprocessing.IGPValueTable

            'read the gp parameters
            'Input Table
            gpParam = DirectCast(gpParams.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            m_ParamValue = gpParam.Value

            ' Parameter values may arrive as GP variables. Those are unpacked to the underlying
            ' value before use.
            If TypeOf m_ParamValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)
            End If
            Dim inputValue As ESRI.ArcGIS.Geodatabase.IGPValue = m_ParamValue
            ' DecodeFeatureLayer fills inputFC by reference.
            m_GPUtilities.DecodeFeatureLayer(inputValue, inputFC, Nothing)



            gpParam = DirectCast(gpParams.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            m_ParamValue = gpParam.Value
            If TypeOf m_ParamValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)
            End If

            Dim outputName As String
            ' The output text is passed to the exporter as the output name and is also used in the
            ' overwrite messages.
            outputName = m_ParamValue.GetAsText

            Dim gpSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = DirectCast(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            Dim pOutVal As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing
            ' If overwriting is allowed, an existing output is remembered in pOutVal and deleted
            ' only after the checks below. Otherwise an error is added and the method returns
            ' before anything is written.
            If m_GPUtilities.Exists(m_ParamValue) Then
                If gpSettings.OverwriteOutput Then
                    pOutVal = m_ParamValue
                Else
                    message.AddError(2, outputName & JalneVik.ModuleConstantEnv.ETFNEnv(10)("overwrite2"))
                    Exit Sub
                End If
            End If

            ' Every editable input field starts with keep. Dictionary.Add throws on a duplicate
            ' name, which sends control to the Catch.
            Dim fieldRules As System.Collections.Generic.Dictionary(Of String, String) = New System.Collections.Generic.Dictionary(Of String, String)
            ' If the input layer could not be decoded, inputFC is Nothing and this line throws.
            ' The Catch then adds the error without touching progress.
            Dim inputFields As ESRI.ArcGIS.Geodatabase.IFields = inputFC.Fields
            For i As Integer = 0 To inputFields.FieldCount - 1
                Dim inputField As ESRI.ArcGIS.Geodatabase.IField = inputFields.Field(i)
                If inputField.Editable = True Then
                    fieldRules.Add(inputField.Name, JalneVik.ModuleConstantEnv.ETFNEnv(11)("keep"))
                End If
            Next i

            gpParam = DirectCast(gpParams.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            m_ParamValue = gpParam.Value
            If TypeOf m_ParamValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)
            End If


            Dim fztDirectParams As New System.Collections.Generic.Dictionary(Of String, String)
            Dim fzuArray As String = String.Empty
            ' Rows override the defaults only for names already in fieldRules. For example, with
            ' editable fields A and B and rows (B, sum) and (C, alpha), where C is not an editable
            ' input field, the result is {A: keep, B: sum}.
            fieldMapTable = DirectCast(m_ParamValue, ESRI.ArcGIS.Geoprocessing.IGPValueTable)
            For i As Integer = 0 To fieldMapTable.RecordCount - 1
                Dim fieldNameValue As ESRI.ArcGIS.Geodatabase.IGPValue = fieldMapTable.GetValue(i, 0)
                If Not fieldNameValue.IsEmpty Then
                    Dim fieldName As String = fieldNameValue.GetAsText
                    Dim ruleValue As ESRI.ArcGIS.Geodatabase.IGPValue = fieldMapTable.GetValue(i, 1)
                    If Not ruleValue.IsEmpty Then
                        Dim rule As String = ruleValue.GetAsText
                        If fieldRules.ContainsKey(fieldName) Then
                            fieldRules(fieldName) = rule
                        End If
                    End If
                End If
            Next i

            ' Compares a sum of App.LookupTables.Offsets entries with 10. If they differ, it shows
            ' a message through LORBEVANMsg and returns without adding a GP error or deleting the
            ' existing output.
            If Not 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10 Then
                Dim fzu As Boolean = App.NativeMethods.LORBEVANMsg(JalneVik.ModuleConstantEnv.ETFNEnv(2)("msgE"))
                Exit Sub
            End If

            ' The same outcome follows when GSCheck rejects the value from GSCode.
            If Not App.KeyTable.GSCheck(App.KeyTable.GSCode()) Then
                Dim fzu As Boolean = App.NativeMethods.LORBEVANMsg(JalneVik.ModuleConstantEnv.ETFNEnv(2)("msgE"))
                Exit Sub
            End If

            ' Deletion is deferred until both checks pass, so a failed check leaves an existing
            ' output in place. The warning is added before the delete.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputName & JalneVik.ModuleConstantEnv.ETFNEnv(10)("overwrite"))
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim newFields As New System.Collections.Generic.Dictionary(Of String, String)
            Dim explodeText As String = JalneVik.ModuleConstantEnv.ETFNEnv(9)("Explode")
            ' VB names are case-insensitive, so this reads the private displayName property above.
            Dim toolTitle As String = DisplayName
            Dim sectionText As String = JalneVik.ModuleConstantEnv.ETFNEnv(10)("section")
            ' bProgressOpen is set right after progress opens, so the Catch closes progress only
            ' when this call has run.
            App.DialogHelper.ETBeatTheClock(sectionText, toolTitle, True)
            bProgressOpen = True

            ' fieldRules maps each editable field name to its merge rule. The exporter returns Nothing
            ' on failure, and that case is handled below.
            Dim outFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = App.FeatureExporter.ETCSExplodeMultiPart(inputFC, outputName, JalneVik.ModuleConstantEnv.ETFNEnv(12)("ExplodeMultiPart"), JalneVik.ModuleConstantEnv.ETFNEnv(1)("et_geometry"), fieldRules, newFields, JalneVik.ModuleConstantEnv.ETFNEnv(9)("addSUM"), False, Nothing, False, False)

            Dim statusText As String
            Dim titled As Boolean
            ' The exporter returned Nothing. The error names the tool, and the two status updates
            ' mirror the success path but use the end text instead of done.
            If outFC Is Nothing Then
                message.AddError(2, JalneVik.ModuleConstantEnv.ETFNEnv(1)("dbcnsvd") & toolTitle & explodeText)

                statusText = JalneVik.ModuleConstantEnv.ETFNEnv(3)("end")
                titled = True
                App.DialogHelper.ETBeatTheClock(statusText, toolTitle, titled)
                statusText = App.ResourceLoader.GetString(54036)
                titled = False
                ' The final update with an empty title is the same call the Catch makes to close
                ' progress.
                App.DialogHelper.ETBeatTheClock(statusText, "", titled)

                Exit Sub
            End If
            ' Success path: shows the done text under the tool title, then makes the same closing
            ' update as the failure path.
            statusText = JalneVik.ModuleConstantEnv.ETFNEnv(2)("done")
            titled = True
            App.DialogHelper.ETBeatTheClock(statusText, toolTitle, titled)
            statusText = App.ResourceLoader.GetString(54036)
            titled = False
            App.DialogHelper.ETBeatTheClock(statusText, "", titled)



        Catch
            ' Adds the execution error with Err.Description. Progress is closed only if it was
            ' opened, so a failure before that point makes no dialog call.
            message.AddError(2, JalneVik.ModuleConstantEnv.ETFNEnv(3)("errExec") & Err.Description)
            If bProgressOpen Then App.DialogHelper.ETBeatTheClock(App.ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
#End Region

End Class
End Namespace
