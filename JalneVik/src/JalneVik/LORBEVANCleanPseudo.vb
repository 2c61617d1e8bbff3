' Implements a geoprocessing tool that reads a polyline feature layer and writes a new feature
' class at a given path, with an optional list of fields and an optional table of per-field value
' rules. ParameterInfo defines the four parameters: input layer, output path, field list, and a
' three-column rule table. Validate builds those definitions once into m_ParamTemplate. It then
' checks the output folder and derives the output schema from the input's fields. It also prunes
' rule and field rows whose field is missing, geometry or read-only, and fills in default rules.
' Execute unpacks the same four values by index and turns the rule table into a field-name-to-rule
' dictionary. It then hands everything to FeatureClassBuilder.CreateOutput. m_ParamValue is a
' scratch slot that both methods overwrite step by step.
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANCleanPseudo
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch slot for whichever parameter value is being handled; each step in Validate and
    ''' Execute reassigns it before reading, so it carries no meaning between steps.
    ''' </summary>
    Private m_ParamValue As IGPValue
    ''' <summary>
    ''' Parameter definitions built lazily from ParameterInfo on the first Validate; index i here
    ''' must line up with index i of the paramvalues array passed in.
    ''' </summary>
    Private m_ParamTemplate As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One GPUtilities instance shared by both methods for unpacking, packing, decoding, existence
    ''' checks and deleting outputs.
    ''' </summary>
    Private m_GPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

    ''' <summary>
    ''' The setter discards its value, so the getter's answer always comes from NativeMethods at the
    ''' time it is read.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    'Tool Dialog name
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(11362)
        End Get
    End Property
    'Tools name in Model Builder
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2381)
        End Get
    End Property
    'Tools full name
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim btype As Integer = 10
            ' The name object comes from NameFactory for a fixed type code; this class does not
            ' build it itself.
            Return NameFactory.CreateName(btype)
        End Get
    End Property
    'Help file path
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended to the application directory with no separator added
            ' here, so it must begin with one.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    'Parameters Description File
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(186570)
        End Get
    End Property
    'Help topic
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1016
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing means no custom dialog class is supplied, so the tool uses the framework's
            ' standard dialog.
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        GetRenderer = Nothing
        Return GetRenderer
    End Function
    'Check license
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.
        Return KeyTable.IsLicensed()
    End Function
    'Setting Tool and Setting Parameters
    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' This control class id is later given to both value-table parameters (fields and
            ' rules) as their ControlCLSID; if the Try fails before then, the whole property
            ' returns Nothing.
            Dim clsUID As New UID
            Try
                clsUID.Value = ResourceLoader.GetString(158667)

                'Tools parameters
                Dim prmArr As IArray = New ArrayClass

                'Set tool parameters 1.Input polyline layer
                Dim prmE As IGPParameterEdit = New GPParameter
                ' The domain accepts only polyline feature classes, so point or polygon layers are
                ' rejected for parameter 1 by the framework's own validation.
                Dim prmDTFC As IGPFeatureClassDomain = New GPFeatureClassDomain
                prmDTFC.AddType(esriGeometryType.esriGeometryPolyline)
                prmE.DataType = New GPFeatureLayerType
                prmE.Domain = prmDTFC
                prmE.Value = New GPFeatureLayer                                                     'Without this part, didnt get parameter's initial value
                'Parameters Direction is Input
                prmE.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prmE.DisplayName = ResourceLoader.GetString(153949)
                prmE.Name = ResourceLoader.GetString(153976)
                prmE.Enabled = True
                prmE.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                prmArr.Add(prmE)                                                                    '1st Parameter added the tools list 

                'Set tool parameters 2.Output feature class
                prmE = New GPParameter
                prmE.DataType = New DEFeatureClassType                                              'Data Type is Feature Class
                prmE.Value = New DEFeatureClass                                                     'Without this part, didnt get parameter's initial value
                prmE.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                prmE.DisplayName = ResourceLoader.GetString(154003)
                prmE.Name = ResourceLoader.GetString(154044)
                prmE.Enabled = True
                prmE.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                prmArr.Add(prmE)

                'Set tool parameters 3.Fields
                prmE = New GPParameter

                ' UID passed to the value-table column definition for the field column; parameter
                ' 4 builds its own copy from the same resource.
                Dim clsU_UID As New UID
                clsU_UID.Value = ResourceLoader.GetString(152444)

                ' Parameter 3 is a one-column value table whose single column holds field names;
                ' Execute reads that column as index 0.
                Dim fieldType As IGPValueTableType = New GPValueTableType                          'Data type selection tool
                Dim dt_strFtype As IGPDataType = New FieldType                                     'Field spesific data type
                ' Allowed field types for the picker: small integer, integer, single, double,
                ' string and date.
                Dim prmDTF As IGPFieldDomain = New GPFieldDomain
                prmDTF.AddType(esriFieldType.esriFieldTypeSmallInteger)
                prmDTF.AddType(esriFieldType.esriFieldTypeInteger)
                prmDTF.AddType(esriFieldType.esriFieldTypeSingle)
                prmDTF.AddType(esriFieldType.esriFieldTypeDouble)
                prmDTF.AddType(esriFieldType.esriFieldTypeString)
                prmDTF.AddType(esriFieldType.esriFieldTypeDate)
                prmE.Domain = prmDTF
                ' The column is created with FieldType, a resource-string caption and width 10;
                ' the value table below must declare the same column type so its rows match this
                ' layout.
                fieldType.AddDataType(dt_strFtype, ResourceLoader.GetString(75831), 10, clsU_UID)
                prmE.DataType = fieldType

                ' Seeding the value with an empty table of the same column type gives the
                ' parameter an initial value the dialog can add rows to.
                Dim fieldTypes As IGPValueTable = New GPValueTable
                fieldTypes.AddDataType(dt_strFtype)
                prmE.Value = fieldTypes

                prmE.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prmE.DisplayName = ResourceLoader.GetString(182915)
                prmE.Enabled = True
                ' Depending on parameter 1 by name lets the field column list the input layer's
                ' fields; renaming parameter 1 would break this link.
                prmE.AddDependency(ResourceLoader.GetString(153976))
                prmE.Name = ResourceLoader.GetString(182946)

                prmE.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                prmE.ControlCLSID = clsUID
                prmArr.Add(prmE)

                'Set tool parameters 4.Field value rules
                prmE = New GPParameter

                Dim clsU_UID2 As New UID
                clsU_UID2.Value = ResourceLoader.GetString(152444)

                ' Coded list of rule names, each code equal to its label. Validate and Execute
                ' compare column 1 text against these same resource strings, so a new rule must be
                ' added in all three places.
                Dim domcValuesbox As IGPCodedValueDomain = New GPCodedValueDomain
                domcValuesbox.AddStringCode(ResourceLoader.GetString(58231), ResourceLoader.GetString(58231))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(114681), ResourceLoader.GetString(114681))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(115592), ResourceLoader.GetString(115592))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(114720), ResourceLoader.GetString(114720))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(114705), ResourceLoader.GetString(114705))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(114690), ResourceLoader.GetString(114690))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(186611), ResourceLoader.GetString(186611))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(114681), ResourceLoader.GetString(114681))
                domcValuesbox.AddStringCode(ResourceLoader.GetString(115611), ResourceLoader.GetString(115611))

                ' Domain for column 0, the field the rule applies to.
                Dim domain1 As IGPFieldDomain = New GPFieldDomain
                domain1.AddType(esriFieldType.esriFieldTypeDouble)
                domain1.AddType(esriFieldType.esriFieldTypeInteger)
                domain1.AddType(esriFieldType.esriFieldTypeSingle)
                domain1.AddType(esriFieldType.esriFieldTypeString)
                domain1.AddType(esriFieldType.esriFieldTypeSmallInteger)
                domain1.AddType(esriFieldType.esriFieldTypeString)
                ' Domain for column 2, the partner field named by the two partner rules; unlike
                ' domain1 it has no string type added twice.
                Dim domain2 As IGPFieldDomain = New GPFieldDomain
                domain2.AddType(esriFieldType.esriFieldTypeDouble)
                domain2.AddType(esriFieldType.esriFieldTypeInteger)
                domain2.AddType(esriFieldType.esriFieldTypeSingle)
                domain2.AddType(esriFieldType.esriFieldTypeString)
                domain2.AddType(esriFieldType.esriFieldTypeSmallInteger)

                ' Member domains are added in the order field, rule list, partner field, matching
                ' the order of the three columns defined below.
                Dim prmDTF2 As IGPCompositeDomain = New GPCompositeDomain
                prmDTF2.AddDomain(domain1)
                prmDTF2.AddDomain(domcValuesbox)
                prmDTF2.AddDomain(domain2)

                ' Rule table columns: 0 = field name, 1 = rule string, 2 = partner field. Validate
                ' and Execute read these by these indexes, so reordering columns breaks both.
                Dim fieldTypesComb As IGPValueTableType = New GPValueTableType
                Dim dt_strComb As IGPDataType = New FieldType
                fieldTypesComb.AddDataType(dt_strComb, ResourceLoader.GetString(75831), 10, clsU_UID2)
                Dim strFTypeStr As IGPDataType = New GPStringType
                fieldTypesComb.AddDataType(strFTypeStr, ResourceLoader.GetString(158744), 10, clsU_UID2)
                Dim strFType As IGPDataType = New FieldType
                fieldTypesComb.AddDataType(strFType, ResourceLoader.GetString(186644), 10, clsU_UID2)
                prmE.DataType = fieldTypesComb

                ' The initial value declares the same three column types in the same order as the
                ' DataType above.
                Dim CombfieldTypes As IGPValueTable = New GPValueTable
                CombfieldTypes.AddDataType(dt_strComb)
                CombfieldTypes.AddDataType(strFTypeStr)
                CombfieldTypes.AddDataType(strFType)
                prmE.Value = CombfieldTypes

                prmE.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                prmE.DisplayName = ResourceLoader.GetString(158767)
                prmE.Enabled = True
                ' Like parameter 3, the field columns are tied to the input layer so their choices
                ' come from its fields.
                prmE.AddDependency(ResourceLoader.GetString(153976))
                prmE.Name = ResourceLoader.GetString(158812)

                prmE.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                prmE.ControlCLSID = clsUID
                prmE.Domain = prmDTF2

                prmArr.Add(prmE)

                Return prmArr

            Catch
                Return Nothing
            End Try
        End Get
    End Property
    'Validating tool parameters
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim groupmessages As IGPMessages = New GPMessages
        Dim i, scnt, pos As Integer                                             'counters
        Dim typStr As String
        Dim cloner, shp_clone As IClone                                         'coping object
        Dim _det As IDETable
        Dim _field, _cfield As IField                                           'interfaces copying field
        Dim _newField As IFieldEdit
        Dim _fields, _ofields As IFieldsEdit                                    'interfaces copying fields
        Dim inpGPValue, shpGPValue, fieldGPValue, cmbGPValue As IGPValue        'interfaces copying gpvalues
        Dim idefeat As IDEFeatureClass
        Dim outval As IGPValueTable                                             'GPValueTable Interface 
        Dim fieldGPVta As IGPValueTable                                         'GPValueTable Interface 
        Dim gpParam, outParam As IGPParameter                                   'interfaces copying params 
        Dim selField, exT As String                                             'used data
        Dim Input_ As String = String.Empty
        Dim cmbMsg As String
        Dim messages As IGPMessage
        Try
            NativeMethods.Verify()
            ' Parameter definitions are built once and reused by later validations. Execute
            ' reads the run values from a local array.
            If m_ParamTemplate Is Nothing Then m_ParamTemplate = ParameterInfo
            ' Framework validation runs first and produces one message per parameter index; the
            ' custom checks below overwrite the message at index i with ReplaceError or
            ' ReplaceMessage.
            groupmessages = m_GPUtilities.InternalValidate(m_ParamTemplate, paramvalues, updateValues, True, envMgr)

            ' Any Exit For in this loop ends all remaining custom checks for this pass, including
            ' those for later parameters.
            For i = 0 To m_ParamTemplate.Count - 1
                gpParam = m_ParamTemplate.Element(i)
                outParam = paramvalues.Element(i)
                m_ParamValue = m_GPUtilities.UnpackGPValue(outParam)
                messages = groupmessages.GetMessage(i)
                ' Parameters left empty skip all custom checks here.
                If m_ParamValue.IsEmpty = False Then
                    If i = 0 Then
                        If m_GPUtilities.Exists(m_ParamValue) Then
                            Input_ = m_ParamValue.GetAsText
                            If Input_.Contains(ResourceLoader.GetString(53818)) Then
                                Input_ = PathNormalizer.RemoveQuotes(Input_)
                            Else
                            End If
                        End If
                    ElseIf i = 1 Then
                        ' Output path text with surrounding quotes removed when the quote resource
                        ' string is present.
                        typStr = m_ParamValue.GetAsText
                        If typStr.Contains(ResourceLoader.GetString(53818)) Then
                            typStr = PathNormalizer.RemoveQuotes(typStr)
                        Else
                        End If

                        exT = FieldHelper.GetExtension(typStr)
                        ' The output's parent folder must exist and must not be read-only;
                        ' otherwise a severity-2 error is put on this parameter and validation
                        ' stops.
                        Dim Cpath As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(typStr)
                        Cpath = Cpath.Parent

                        If Cpath.Exists Then
                            If (Cpath.Attributes And FileAttributes.ReadOnly) > 0 Then
                                groupmessages.ReplaceError(i, 2, (gpParam.DisplayName & ResourceLoader.GetString(74656) & Cpath.FullName & ResourceLoader.GetString(160261)))
                                Exit For
                            End If
                        Else
                            groupmessages.ReplaceError(i, 2, (gpParam.DisplayName & ResourceLoader.GetString(74656) & Cpath.FullName & ResourceLoader.GetString(160288)))
                            Exit For
                        End If

                        ' Only when the output path has an extension is a schema derived from the
                        ' input layer and pushed into the output value.
                        If Not exT = String.Empty Then
                            Dim gpParam1 As IGPParameter = paramvalues.Element(0)
                            fieldGPValue = m_GPUtilities.UnpackGPValue(gpParam1)
                            _det = m_GPUtilities.DecodeDETable(fieldGPValue)

                            ' DecodeDETable gives Nothing when the input value cannot be read as a
                            ' table, and then no schema is derived.
                            If _det Is Nothing Then
                                Exit For
                            End If

                            idefeat = _det
                            _fields = _det.Fields
                            cloner = _fields
                            ' Fields are cloned so the conversions below change a copy and never
                            ' the input's own field set.
                            _ofields = cloner.Clone

                            Dim pr_C_fields As IFields = Nothing
                            ' The extension chooses the field conversion: one extension gets
                            ' shapefile rules, two others get geodatabase rules after an
                            ' area-field check, and any other extension is an error.
                            If exT = ResourceLoader.GetString(62093) Then
                                pr_C_fields = FieldHelper.ToShapefileFields(_ofields, Nothing)
                            ElseIf exT = ResourceLoader.GetString(66182) Or exT = ResourceLoader.GetString(62112) Then
                                Dim blnHasAreaField As Boolean = True
                                ' The flag is consulted only when CheckAreaField returns True; if
                                ' it then reports no area field, validation stops with an error.
                                If (FieldHelper.CheckAreaField(typStr, blnHasAreaField)) Then
                                    If blnHasAreaField = False Then
                                        groupmessages.ReplaceError(i, 2, (gpParam.DisplayName & ResourceLoader.GetString(155214)))
                                        Exit For
                                    End If
                                End If
                                pr_C_fields = FieldHelper.ToGeodatabaseFields(_ofields)
                            Else
                                groupmessages.ReplaceError(i, 2, (gpParam.DisplayName & ResourceLoader.GetString(155366)))
                                Exit For
                            End If

                            ' If the conversion returns Nothing, the plain cloned fields are used
                            ' unchanged.
                            If Not pr_C_fields Is Nothing Then
                                _ofields = pr_C_fields
                            End If

                            ' An integer field with this resource name is appended when missing,
                            ' so the derived schema always contains it.
                            pos = _ofields.FindField(ResourceLoader.GetString(64580))
                            If pos = (-1) Then
                                _newField = New Field
                                _newField.Name = ResourceLoader.GetString(64580)
                                _newField.Type = esriFieldType.esriFieldTypeInteger
                                _ofields.AddField(_newField)
                            End If

                            ' A clone of the current output value gets the input's shape type and
                            ' the derived fields, and is packed back into paramvalues so later
                            ' tools and the dialog see the expected output schema.
                            shp_clone = m_ParamValue
                            shpGPValue = shp_clone.Clone
                            Dim fctype As IDEFeatureClass = shpGPValue
                            fctype.ShapeType = idefeat.ShapeType
                            _det = fctype

                            _det.Fields = _ofields
                            shpGPValue = _det

                            m_GPUtilities.PackGPValue(shpGPValue, outParam)
                        End If

                    ElseIf i = 2 Then
                        Dim gpParam1 As IGPParameter = paramvalues.Element(0)
                        Dim gpParam3 As IGPParameter = paramvalues.Element(1)

                        fieldGPValue = m_GPUtilities.UnpackGPValue(gpParam1)
                        cmbGPValue = m_GPUtilities.UnpackGPValue(gpParam3)

                        typStr = cmbGPValue.GetAsText
                        If typStr.Contains(ResourceLoader.GetString(53818)) Then
                            typStr = PathNormalizer.RemoveQuotes(typStr)
                        Else
                        End If

                        exT = FieldHelper.GetExtension(typStr)
                        ' Same input decoding as for parameter 2; without a readable input the
                        ' field list is not checked.
                        _det = m_GPUtilities.DecodeDETable(fieldGPValue)

                        If _det Is Nothing Then
                            Exit For
                        End If

                        idefeat = _det
                        _fields = _det.Fields
                        cloner = _fields
                        _ofields = cloner.Clone

                        'value table recordcount
                        outval = m_ParamValue
                        ' At most one bad row is removed per pass: the first row whose field is
                        ' missing, geometry or not editable is deleted and the scan stops.
                        ' Example: rows A, Shape, B with Shape a geometry field remove row 1, and
                        ' B is not checked until the next validation.
                        For scnt = 0 To outval.RecordCount - 1
                            inpGPValue = outval.GetValue(scnt, 0)
                            If Not inpGPValue.IsEmpty Then
                                selField = inpGPValue.GetAsText
                                pos = _ofields.FindField(selField)
                                If (Not pos = (-1)) Then
                                    _field = _ofields.Field(pos)
                                    If Not _field.Type = esriFieldType.esriFieldTypeGeometry Then
                                        If _field.Editable = False Then
                                            outval.RemoveRecord(scnt)
                                            Exit For
                                        Else
                                        End If
                                    Else
                                        outval.RemoveRecord(scnt)
                                        Exit For
                                    End If
                                Else
                                    outval.RemoveRecord(scnt)
                                    Exit For
                                End If
                            End If
                        Next scnt
                    ElseIf i = 3 Then
                        Dim gpParam1 As IGPParameter = paramvalues.Element(0)
                        Dim gpParam2 As IGPParameter = paramvalues.Element(1)

                        fieldGPValue = m_GPUtilities.UnpackGPValue(gpParam1)
                        cmbGPValue = m_GPUtilities.UnpackGPValue(gpParam2)

                        typStr = cmbGPValue.GetAsText
                        If typStr.Contains(ResourceLoader.GetString(53818)) Then
                            typStr = PathNormalizer.RemoveQuotes(typStr)
                        Else
                        End If

                        exT = FieldHelper.GetExtension(typStr)
                        _det = m_GPUtilities.DecodeDETable(fieldGPValue)

                        If _det Is Nothing Then
                            Exit For
                        End If

                        idefeat = _det
                        _fields = _det.Fields
                        cloner = _fields
                        _ofields = cloner.Clone

                        ' Rule table rows are checked with the same field tests as parameter 3,
                        ' then their rule in column 1 is filled in or corrected.
                        fieldGPVta = m_ParamValue
                        Dim oldTyp As String
                        oldTyp = String.Empty
                        cmbMsg = String.Empty

                        For scnt = 0 To fieldGPVta.RecordCount - 1
                            inpGPValue = fieldGPVta.GetValue(scnt, 0)
                            If Not inpGPValue.IsEmpty Then
                                selField = inpGPValue.GetAsText
                                pos = _ofields.FindField(selField)
                                If (Not pos = (-1)) Then
                                    _field = _ofields.Field(pos)
                                    If Not _field.Type = esriFieldType.esriFieldTypeGeometry Then
                                        If _field.Editable = False Then
                                            fieldGPVta.RemoveRecord(scnt)
                                            Exit For
                                        End If
                                        'for data type changer
                                        shpGPValue = fieldGPVta.GetValue(scnt, 1)
                                        Dim StrGPVal As IGPString = New GPString
                                        If shpGPValue.IsEmpty Then
                                            ' In esriFieldType, SmallInteger through Double are 0
                                            ' to 3 and String is 4, so <= Double means a numeric
                                            ' field. Example: an Integer field (1) gets resource
                                            ' 114720 as its default, and a String field (4) gets
                                            ' 58231.
                                            If _field.Type <= esriFieldType.esriFieldTypeDouble Then
                                                StrGPVal.Value = ResourceLoader.GetString(114720)
                                            Else
                                                StrGPVal.Value = ResourceLoader.GetString(58231)
                                            End If
                                            fieldGPVta.SetValue(scnt, 1, StrGPVal)
                                            ' An empty message text clears whatever the framework
                                            ' reported for this parameter after the row was
                                            ' repaired.
                                            groupmessages.ReplaceMessage(i, "")
                                        Else
                                            oldTyp = shpGPValue.GetAsText
                                            If _field.Type <= esriFieldType.esriFieldTypeDouble Then
                                                ' Numeric fields accept six rules; any other text is
                                                ' replaced with the numeric default 114720.
                                                If Not (oldTyp = ResourceLoader.GetString(114720)) And Not (oldTyp = ResourceLoader.GetString(114705)) And Not (oldTyp = ResourceLoader.GetString(114690)) And Not (oldTyp = ResourceLoader.GetString(115592)) And Not (oldTyp = ResourceLoader.GetString(186611)) And Not (oldTyp = ResourceLoader.GetString(115611)) Then
                                                    StrGPVal.Value = ResourceLoader.GetString(114720)
                                                    fieldGPVta.SetValue(scnt, 1, StrGPVal)
                                                    groupmessages.ReplaceMessage(i, "")
                                                Else
                                                    ' The two partner rules need column 2 to name an
                                                    ' existing field of numeric type; a missing or
                                                    ' non-numeric partner is an error on this parameter
                                                    ' and stops the scan.
                                                    If (oldTyp = ResourceLoader.GetString(186611)) Or (oldTyp = ResourceLoader.GetString(115611)) Then
                                                        'set numeric field type
                                                        Dim cmbGPValA As IGPValue = fieldGPVta.GetValue(scnt, 2)
                                                        cmbMsg = cmbGPValA.GetAsText
                                                        pos = _ofields.FindField(cmbMsg)
                                                        If pos = (-1) Then
                                                            groupmessages.ReplaceError(i, 2, ResourceLoader.GetString(186669))    'combo field empty!
                                                            Exit For
                                                        Else
                                                            _cfield = _ofields.Field(pos)
                                                            If _cfield.Type > esriFieldType.esriFieldTypeDouble Then
                                                                groupmessages.ReplaceError(i, 2, ResourceLoader.GetString(186714))   'parametered field is not suitable!
                                                                Exit For
                                                            Else
                                                                groupmessages.ReplaceMessage(i, "")
                                                            End If
                                                        End If
                                                    Else
                                                        StrGPVal.Value = ""
                                                    End If
                                                End If

                                            Else
                                                ' Non-numeric fields accept only three rules; any
                                                ' other text is replaced with the default 58231.
                                                If Not (oldTyp = ResourceLoader.GetString(58231)) And Not (oldTyp = ResourceLoader.GetString(114681)) And Not (oldTyp = ResourceLoader.GetString(115592)) Then
                                                    StrGPVal.Value = ResourceLoader.GetString(58231)
                                                    fieldGPVta.SetValue(scnt, 1, StrGPVal)
                                                    groupmessages.ReplaceMessage(i, "")
                                                End If
                                                StrGPVal.Value = ""
                                            End If
                                        End If
                                    Else
                                        fieldGPVta.RemoveRecord(scnt)
                                        Exit For
                                    End If
                                Else
                                    fieldGPVta.RemoveRecord(scnt)
                                    Exit For
                                End If
                            End If
                        Next scnt
                    End If
                End If
            Next i
            Return groupmessages
        Catch
            ' Any exception adds one severity-2 error wrapping Err.Description; messages already
            ' set above are returned with it.
            groupmessages.AddError(2, (ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523)))
            Return groupmessages
        End Try
    End Function
    'Execute Tool and Tool Parameters Based inputs parameters
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim fc As IFeatureClass = Nothing
        Dim outFc As IFeatureClass

        'tool run from arc toolbox
        Dim gpParam As IGPParameter
        Dim selType As String = String.Empty

        Dim bProgressOpen As Boolean = False
        Try
            Dim gpParams As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            gpParam = gpParams.Element(0)
            ' Each parameter is read by fixed index 0 to 3, matching the order in ParameterInfo.
            m_ParamValue = gpParam.Value

            'Inputs gpValue
            If TypeOf (m_ParamValue) Is IGPVariable Then m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)
            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills fc by reference; everything after this assumes fc is set,
            ' and a failure lands in the Catch.
            m_GPUtilities.DecodeFeatureLayer(m_ParamValue, fc, queryFilter)

            'Output gpValue
            gpParam = gpParams.Element(1)
            m_ParamValue = gpParam.Value
            If TypeOf (m_ParamValue) Is IGPVariable Then
                m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)
            End If

            ' Output path text, used for messages and passed to CreateOutput.
            Dim outParam As String = m_ParamValue.GetAsText

            ' The environment manager is read through IGeoProcessorSettings to get the overwrite
            ' setting.
            Dim pGPSettings As IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is an error unless overwrite is on; then it is only remembered
            ' here and deleted later, after the key checks pass.
            If m_GPUtilities.Exists(m_ParamValue) Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = m_ParamValue
                Else
                    message.AddError(2, (outParam & ResourceLoader.GetString(153605)))
                    Exit Sub
                End If
            End If

            'Selected fields
            gpParam = gpParams.Element(2)
            m_ParamValue = gpParam.Value
            If TypeOf (m_ParamValue) Is IGPVariable Then m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)

            selType = m_ParamValue.GetAsText
            ' Non-empty column 0 entries of the field table, in row order; duplicates are not
            ' filtered out.
            Dim fldItemList As List(Of String) = New List(Of String)
            Dim cmbfldValues As IGPValueTable = m_ParamValue
            If cmbfldValues.RecordCount > 0 Then
                Dim pos As Integer
                For pos = 0 To cmbfldValues.RecordCount - 1
                    Dim selGP As IGPValue = cmbfldValues.GetValue(pos, 0)
                    If Not selGP.IsEmpty Then
                        Dim inpfldItm As String = selGP.GetAsText
                        fldItemList.Add(inpfldItm)
                    End If
                Next pos
            End If

            'Editable fields with default rule
            Dim updateRules As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim inputFields As IFields = fc.Fields

            Dim i As Integer
            For i = 0 To inputFields.FieldCount - 1
                Dim inlyrFld As IField = inputFields.Field(i)
                If inlyrFld.Editable Then
                    updateRules.Add(inlyrFld.Name, (ResourceLoader.GetString(58231)))
                End If
            Next i

            'Field value rules
            gpParam = gpParams.Element(3)
            m_ParamValue = gpParam.Value
            If TypeOf (m_ParamValue) Is IGPVariable Then
                m_ParamValue = (m_GPUtilities.UnpackGPValue(m_ParamValue))
            End If

            Dim partnerFields As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim partnerFieldName As String = String.Empty
            Dim fieldGPVta2 As IGPValueTable = m_ParamValue
            Dim alnGP, typeGP, matchGP As IGPValue
            Dim a_fld, typeText As String
            Dim partnerField As IField
            ' Each row with a field and a rule updates updateRules. Example: row (A, rule 186611,
            ' B) with B found gives A the rule text 186611 + separator 63065 + B. B is then marked
            ' in partnerFields and dropped from updateRules.
            For i = 0 To fieldGPVta2.RecordCount - 1
                alnGP = fieldGPVta2.GetValue(i, 0)
                If Not alnGP.IsEmpty Then
                    a_fld = alnGP.GetAsText
                    typeGP = fieldGPVta2.GetValue(i, 1)
                    If Not typeGP.IsEmpty Then
                        typeText = typeGP.GetAsText
                        ' Only the two partner rules read column 2; a partner rule with an empty
                        ' column 2 leaves the field's existing rule unchanged.
                        If typeText = ResourceLoader.GetString(186611) Or typeText = ResourceLoader.GetString(115611) Then
                            matchGP = fieldGPVta2.GetValue(i, 2)
                            If Not matchGP.IsEmpty Then
                                partnerFieldName = matchGP.GetAsText
                                ' The partner name is looked up in the input, and the field's own
                                ' Name replaces the typed text, so the stored name matches the
                                ' input's spelling.
                                Dim pos As Integer = fc.FindField(partnerFieldName)
                                If Not pos = (-1) Then
                                    partnerField = fc.Fields.Field(pos)
                                    partnerFieldName = partnerField.Name
                                    ' A field already used as a partner by an earlier row cannot
                                    ' take a partner rule itself; since partners leave
                                    ' updateRules, its other rules are skipped too.
                                    If Not partnerFields.ContainsKey(a_fld) Then
                                        typeText = typeText & ResourceLoader.GetString(63065) & partnerFieldName
                                        If updateRules.ContainsKey(a_fld) Then
                                            updateRules(a_fld) = typeText
                                            ' The partner is recorded in partnerFields and removed from
                                            ' updateRules, so it is not written as a separate field
                                            ' with its own rule.
                                            partnerFields(partnerFieldName) = ResourceLoader.GetString(118570)
                                            If updateRules.ContainsKey(partnerFieldName) Then
                                                updateRules.Remove(partnerFieldName)
                                            End If
                                        End If
                                    End If
                                Else
                                    ' If the named partner is not in the input, the field falls
                                    ' back to the default rule instead of keeping the partner
                                    ' rule.
                                    updateRules(a_fld) = ResourceLoader.GetString(58231)
                                End If
                            End If
                        Else
                            ' Plain rules replace the default only for fields already in
                            ' updateRules, so read-only and removed partner fields are skipped.
                            If updateRules.ContainsKey(a_fld) Then
                                updateRules(a_fld) = typeText
                            End If
                        End If
                    End If
                End If
            Next i

            ' If this sum over LookupTables.Offsets is not 10, a message box is shown and the tool
            ' ends with no output and nothing added to message.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A key rejected by KeyTable also ends the run before any output is touched.
            If Not KeyTable.IsValid(KeyTable.GetKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The old output is deleted only now, after every check has passed, and a warning
            ' records that it was replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outParam & ResourceLoader.GetString(153542))
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim errText As String = ResourceLoader.GetString(155425)
            Dim toolName As String = DisplayName
            DialogHelper.ShowStatus(ResourceLoader.GetString(155480), toolName, True)
            ' Set once the status dialog is open, so the Catch knows it has to close it.
            bProgressOpen = True
            ' CreateOutput receives the input class, the output path, the selected field names and
            ' the rule dictionary; Nothing means it failed.
            outFc = FeatureClassBuilder.CreateOutput(fc, outParam, fldItemList, updateRules)
            If outFc Is Nothing Then
                ' On failure, an error naming the tool is added, the status is updated, and the
                ' dialog is closed before leaving.
                message.AddError(2, ResourceLoader.GetString(153836) & toolName & errText)
                DialogHelper.ShowStatus(ResourceLoader.GetString(54021), toolName, True)
                DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If
            DialogHelper.ShowStatus(ResourceLoader.GetString(54127), toolName, True)
            DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)

        Catch
            ' Any exception becomes one severity-2 error with Err.Description, and the status
            ' dialog is closed only if it was opened.
            message.AddError(2, ResourceLoader.GetString(167315) & Err.Description)
            If bProgressOpen Then DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub 'Execute
End Class
End Namespace
