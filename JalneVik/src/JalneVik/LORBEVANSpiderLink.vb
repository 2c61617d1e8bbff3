' Defines a geoprocessing tool that takes a point layer with one of its fields and a second layer
' with one of its fields, and writes a polyline feature class through
' BufferBuilder.WriteSpiderDiagram. ParameterInfo builds an eight-parameter template. Validate
' checks user input against that template and shapes the output schema before the tool runs.
' Execute reads the same eight values by position and hands them on. The parameter order fixed in
' ParameterInfo is what both other methods rely on, so reordering it means updating every index in
' Validate and Execute.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPToolBackground as well as IGPFunction, so the framework can ask whether the tool
''' may run as background geoprocessing.
''' </summary>
Public Class LORBEVANSpiderLink
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Scratch slot reused for every unpacked parameter value in Validate and Execute. Each step
    ''' overwrites it, so it holds only the last value read and carries no meaning between calls.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Template parameters for Validate. It is filled from ParameterInfo only when empty, and
    ''' Execute reads the executed parameters from its own local array.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One GPUtilities per tool instance, shared by Validate and Execute for unpacking, decoding,
    ''' packing, existence checks and deletion.
    ''' </summary>
    Private m_gpUtilities2 As GPUtilities

    Public Sub New()
        m_gpUtilities2 = New GPUtilities
    End Sub

    ''' <summary>
    ''' The setter discards assigned values and the getter always asks NativeMethods, so background
    ''' capability cannot be switched from outside.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(39135)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(102), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1122
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined directly with a resource string,
            ' so any path separator must come from the resource text.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(157697)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(5805)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            ' One UID is created and assigned as ControlCLSID to both field parameters, so they
            ' share the same control class.
            Dim pID3 As UID = New UID
            Try
                CType(pID3, IUID).Value = ResourceLoader.GetString(152444)

                ' Positions in in_array are fixed: 0 point layer, 1 field of it, 2 second layer, 3
                ' field of it, 4 output feature class, 5 and 6 optional booleans, 7 optional
                ' double. Validate and Execute address parameters by these indexes.
                Dim in_array As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim p2 As IGPParameterEdit = New GPParameter
                Dim pFilter1 As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only point geometry is accepted for the first layer; the layer at index 2 gets
                ' no domain, so any geometry type passes there.
                pFilter1.AddType(esriGeometryType.esriGeometryPoint)

                p2.DataType = New GPFeatureLayerType
                p2.Domain = CType(pFilter1, IGPDomain)
                p2.Value = New GPFeatureLayer
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                p2.DisplayName = ResourceLoader.GetString(156736)
                p2.Enabled = True
                p2.Name = ResourceLoader.GetString(157736)
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                in_array.Add(p2)

                p2 = New GPParameter

                p2.DataType = New FieldType

                Dim pFilter4 As IGPFieldDomain = New GPFieldDomain
                ' The key field may be numeric or text; other field types, such as dates, are left
                ' out of the domain.
                pFilter4.AddType(esriFieldType.esriFieldTypeDouble)
                pFilter4.AddType(esriFieldType.esriFieldTypeInteger)
                pFilter4.AddType(esriFieldType.esriFieldTypeSingle)
                pFilter4.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFilter4.AddType(esriFieldType.esriFieldTypeString)

                p2.Domain = CType(pFilter4, IGPDomain)
                p2.Value = New Field
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                p2.DisplayName = ResourceLoader.GetString(157767)
                p2.Enabled = True
                ' The dependency uses the Name of parameter 0, so the field list comes from that
                ' layer. Both strings use the same resource id, which keeps them in step.
                p2.AddDependency(ResourceLoader.GetString(157736))
                p2.Name = ResourceLoader.GetString(157804)
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                p2.ControlCLSID = pID3
                in_array.Add(p2)

                p2 = New GPParameter
                p2.DataType = New GPFeatureLayerType
                p2.Value = New GPFeatureLayer
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                p2.DisplayName = ResourceLoader.GetString(156798)
                p2.Enabled = True
                p2.Name = ResourceLoader.GetString(157841)
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                in_array.Add(p2)

                p2 = New GPParameter
                p2.DataType = New FieldType

                pFilter4 = New GPFieldDomain
                pFilter4.AddType(esriFieldType.esriFieldTypeDouble)
                pFilter4.AddType(esriFieldType.esriFieldTypeInteger)
                pFilter4.AddType(esriFieldType.esriFieldTypeSingle)
                pFilter4.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFilter4.AddType(esriFieldType.esriFieldTypeString)

                p2.Domain = CType(pFilter4, IGPDomain)
                p2.Value = New Field
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                p2.DisplayName = ResourceLoader.GetString(157880)
                p2.Enabled = True
                ' Same dependency pattern as parameter 1, tying this field list to the layer at
                ' index 2.
                p2.AddDependency(ResourceLoader.GetString(157841))
                p2.Name = ResourceLoader.GetString(157925)
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                p2.ControlCLSID = pID3
                in_array.Add(p2)

                p2 = New GPParameter
                p2.DataType = New DEFeatureClassType
                p2.Value = New DEFeatureClass
                ' Output direction marks this as the result; Validate later packs a derived schema
                ' into it.
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                p2.DisplayName = ResourceLoader.GetString(154003)
                p2.Enabled = True
                p2.Name = ResourceLoader.GetString(154044)
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                in_array.Add(p2)

                p2 = New GPParameter
                p2.DataType = New GPBooleanType
                p2.Value = New GPBoolean
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                p2.DisplayName = ResourceLoader.GetString(157970)
                p2.Enabled = True
                p2.Name = ResourceLoader.GetString(158035)
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                in_array.Add(p2)

                p2 = New GPParameter
                p2.DataType = New GPBooleanType
                p2.Value = New GPBoolean
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                p2.DisplayName = ResourceLoader.GetString(158060)
                p2.Enabled = True
                p2.Name = ResourceLoader.GetString(158175)
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                in_array.Add(p2)

                p2 = New GPParameter
                p2.DataType = New GPDoubleType
                p2.Value = New GPDouble
                p2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                p2.DisplayName = ResourceLoader.GetString(153215)
                p2.Enabled = True
                p2.Name = ResourceLoader.GetString(153246)
                ' Optional tolerance; Validate rejects negative values.
                p2.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                in_array.Add(p2)

                Return in_array

            Catch
                ' On any failure the template is Nothing. Validate then stores Nothing, its Count
                ' call throws into its Catch, and the template is rebuilt on the next Validate
                ' call because m_paramvalues is still Nothing.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard validation against the cached template, then adds tool-specific checks per
    ''' index. ReplaceError with severity 2 turns a parameter's own message into an error, and any
    ''' exception becomes one appended error instead of being raised.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim fClass1 As IFeatureClass = Nothing, fClass2 As IFeatureClass = Nothing
        Dim message1 As IGPMessage, messages1 As IGPMessages

        messages1 = New GPMessages
        Dim outputName As String = String.Empty

        Try
            NativeMethods.CheckOutArcInfoLicense()

            If (m_paramvalues Is Nothing) Then
                m_paramvalues = ParameterInfo
            End If

            ' InternalValidate checks the live values against the template and may update them
            ' when updateValues is set. Its messages are indexed like the parameters, which
            ' GetMessage(index1) below relies on.
            messages1 = m_gpUtilities2.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            Dim index1 As Integer

            ' The loop runs over the template count and reads the live array with the same index,
            ' so both arrays must have the same length and order.
            For index1 = 0 To m_paramvalues.Count() - 1

                Dim param1 As IGPParameter = CType(m_paramvalues.Element(index1), IGPParameter)
                Dim param2 As IGPParameter = CType(paramvalues.Element(index1), IGPParameter)

                m_value = m_gpUtilities2.UnpackGPValue(param2)

                message1 = messages1.GetMessage(index1)

                ' Empty parameters are skipped, so an unset tolerance is never parsed and the
                ' output schema is built only once an output path has been entered.
                If Not m_value.IsEmpty() Then

                    If (index1 = 0) Then
                        If m_gpUtilities2.Exists(m_value) Then
                            Dim value1 As String = m_value.GetAsText()

                            If (value1.Contains(ResourceLoader.GetString(53818))) Then
                                value1 = PathNormalizer.CheckRef(value1)
                            End If

                            ' fClass1 is set here and read when index 2 is reached later in the
                            ' same loop. If parameter 0 is empty or not found, fClass1 stays
                            ' Nothing and the spatial-reference check is skipped.
                            m_gpUtilities2.DecodeFeatureLayer(m_value, fClass1, Nothing)
                        End If
                    ElseIf (index1 = 1) Then
                    ElseIf (index1 = 2) Then

                        If m_gpUtilities2.Exists(m_value) Then

                            Dim value2 As String = m_value.GetAsText()

                            If (value2.Contains(ResourceLoader.GetString(53818))) Then
                                value2 = PathNormalizer.CheckRef(value2)
                            End If

                            m_gpUtilities2.DecodeFeatureLayer(m_value, fClass2, Nothing)

                            If Not (fClass1 Is Nothing) Then
                                Dim ds1 As IGeoDataset = CType(fClass1, IGeoDataset)
                                Dim SR1 As ISpatialReference = ds1.SpatialReference

                                ds1 = CType(fClass2, IGeoDataset)
                                Dim SR2 As ISpatialReference = ds1.SpatialReference

                                ' When NativeMethods.SpatialReferenceEqual reports the two layers'
                                ' references as different, parameter 2 is marked as an error.
                                If Not NativeMethods.SpatialReferenceEqual(SR1, SR2) Then
                                    messages1.ReplaceError(index1, 2, ResourceLoader.GetString(153277))
                                End If
                            End If
                        End If
                    ElseIf (index1 = 3) Then
                    ElseIf (index1 = 4) Then

                        Dim pOutstring As String = m_value.GetAsText()

                        If pOutstring.Contains(ResourceLoader.GetString(53818)) Then
                            pOutstring = PathNormalizer.CheckRef(pOutstring)
                        End If

                        Dim OutTableFormat As String
                        ' GetFileType classifies the output path; an empty result skips schema
                        ' building without any error.
                        OutTableFormat = FieldHelper.GetFileType(pOutstring)

                        If OutTableFormat <> String.Empty Then

                            ' The output schema starts from the fields of parameter 0, not
                            ' parameter 2, because the clone below is taken from the first layer's
                            ' table.
                            Dim pGPParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim pVarValue As IGPValue = m_gpUtilities2.UnpackGPValue(pGPParam)

                            Dim pInDEFeatureClass As IDEFeatureClass
                            Dim pInDEFeatureClass2 As IDEFeatureClass
                            Dim OutFields As IFieldsEdit, TempOutFields As IFieldsEdit, pOutFields As IFields
                            Dim bisNumeric As Boolean

                            Dim pInDETable As IDETable
                            pInDETable = m_gpUtilities2.DecodeDETable(pVarValue)

                            ' If the first layer cannot be decoded as a table, validation returns
                            ' early. The output then gets no derived schema, and the tolerance
                            ' check at index 7 does not run in this pass.
                            If pInDETable Is Nothing Then
                                Return messages1
                            End If

                            pInDEFeatureClass2 = CType(pInDETable, IDEFeatureClass)

                            OutFields = CType(pInDETable.Fields, IFieldsEdit)
                            ' The fields are cloned so that adapting or adding fields for the
                            ' output never alters the input layer's own field collection.
                            TempOutFields = CType(CType(OutFields, IClone).Clone, IFieldsEdit)

                            pOutFields = Nothing

                            ' One format goes through UpdateFields, and two others go through
                            ' CheckReqFields and then UpdatingFields. Any other non-empty format
                            ' is rejected as an error on the output parameter, and validation
                            ' stops.
                            If OutTableFormat = ResourceLoader.GetString(62093) Then
                                pOutFields = FieldHelper.UpdateFields(TempOutFields, Nothing)

                            ElseIf OutTableFormat = ResourceLoader.GetString(66182) Or OutTableFormat = ResourceLoader.GetString(62112) Then

                                ' bisNumeric starts True. When CheckReqFields returns True and
                                ' bisNumeric is then False, the output is rejected and validation
                                ' returns at once.
                                bisNumeric = True

                                If FieldHelper.CheckReqFields(pOutstring, bisNumeric) Then

                                    If bisNumeric = False Then
                                        messages1.ReplaceError(index1, 2, param1.DisplayName & ResourceLoader.GetString(155214))
                                        Return messages1
                                    End If

                                End If

                                pOutFields = FieldHelper.UpdatingFields(TempOutFields)
                            Else
                                messages1.ReplaceError(index1, 2, param1.DisplayName & ResourceLoader.GetString(155366))
                                Return messages1
                            End If

                            ' If the helper returned Nothing, the unmodified clone is kept as the
                            ' schema.
                            If (Not pOutFields Is Nothing) Then
                                TempOutFields = CType(pOutFields, IFieldsEdit)
                            End If

                            Dim lfieldExist As Long
                            ' FindField returns -1 for a missing name, so each of the four result
                            ' fields is added only when the schema lacks it. The first three are
                            ' integers and the last is a double.
                            lfieldExist = TempOutFields.FindField(ResourceLoader.GetString(64580))

                            If (lfieldExist = -1) Then
                                Dim LField As IFieldEdit
                                LField = New Field
                                LField.Name_2 = ResourceLoader.GetString(64580)
                                LField.Type_2 = esriFieldType.esriFieldTypeInteger
                                TempOutFields.AddField(LField)

                            End If

                            lfieldExist = TempOutFields.FindField(ResourceLoader.GetString(96108))

                            If (lfieldExist = -1) Then
                                Dim LField As IFieldEdit
                                LField = New Field
                                LField.Name_2 = ResourceLoader.GetString(96108)
                                LField.Type_2 = esriFieldType.esriFieldTypeInteger
                                TempOutFields.AddField(LField)

                            End If

                            lfieldExist = TempOutFields.FindField(ResourceLoader.GetString(96127))

                            If (lfieldExist = -1) Then
                                Dim LField As IFieldEdit
                                LField = New Field
                                LField.Name_2 = ResourceLoader.GetString(96127)
                                LField.Type_2 = esriFieldType.esriFieldTypeInteger
                                TempOutFields.AddField(LField)

                            End If

                            lfieldExist = TempOutFields.FindField(ResourceLoader.GetString(64635))

                            If (lfieldExist = -1) Then
                                Dim LField As IFieldEdit
                                LField = New Field
                                LField.Name_2 = ResourceLoader.GetString(64635)
                                LField.Type_2 = esriFieldType.esriFieldTypeDouble
                                TempOutFields.AddField(LField)

                            End If

                            ' The output value is cloned, so shape type and fields are set on a
                            ' copy. That copy is then packed back into the live parameter, so the
                            ' framework sees the output schema before Execute runs.
                            Dim outputValue As IGPValue = CType(CType(m_value, IClone).Clone, IGPValue)

                            pInDEFeatureClass = CType(outputValue, IDEFeatureClass)

                            ' The shape type is set to polyline even though the first input layer
                            ' is restricted to points.
                            pInDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline

                            pInDETable = CType(pInDEFeatureClass, IDETable)

                            pInDETable.Fields = TempOutFields

                            outputValue = CType(pInDETable, IGPValue)

                            m_gpUtilities2.PackGPValue(outputValue, param2)

                        End If

                    ElseIf (index1 = 5) Then
                    ElseIf (index1 = 6) Then
                    ElseIf (index1 = 7) Then

                        ' Text that CDbl cannot convert throws into the Catch. For example, -5
                        ' gives the negative-value error on parameter 7, while 0 is accepted.
                        If CDbl(m_value.GetAsText()) < 0 Then
                            messages1.ReplaceError(index1, 2, param1.DisplayName & ResourceLoader.GetString(153445))
                        End If

                    End If
                End If
            Next

            Return messages1
        Catch
            ' The error is appended rather than replacing a parameter message, so it applies to
            ' the tool as a whole. Err.Description carries the exception text between the two
            ' resource strings.
            messages1.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return messages1
        End Try

    End Function

    ''' <summary>
    ''' Reads the eight parameters in ParameterInfo order and unpacks any IGPVariable to its
    ''' underlying value. It then runs license checks, removes an existing output if allowed, and
    ''' calls WriteSpiderDiagram. Failures are reported through message rather than thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim fieldname As IGPBoolean, checksplit As Boolean, splinetype As Boolean, splinetolerance As Double
        Dim infeatureclass As IFeatureClass = Nothing
        Dim outputlayer As IFeatureClass
        Dim xy_featureclass As IFeatureClass = Nothing
        Dim bProgressorShown As Boolean = False
        Try
            ' This local shadows the m_paramvalues field, so Execute works only on the array it
            ' receives and never touches Validate's template.
            Dim m_paramvalues As IArray = paramvalues
            Dim param1 As IGPParameter = CType(m_paramvalues.Element(0), IGPParameter)
            m_value = param1.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            ' infeatureclass is filled through the argument of DecodeFeatureLayer and passed on
            ' unchanged to WriteSpiderDiagram.
            m_gpUtilities2.DecodeFeatureLayer(m_value, infeatureclass, Nothing)

            Dim param2 As IGPParameter = CType(m_paramvalues.Element(1), IGPParameter)
            Dim uniquefield As String

            m_value = param2.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            ' The field parameter is passed on as its text, not as a field object.
            uniquefield = m_value.GetAsText()

            Dim param3 As IGPParameter = CType(m_paramvalues.Element(2), IGPParameter)

            m_value = param3.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            m_gpUtilities2.DecodeFeatureLayer(m_value, xy_featureclass, Nothing)

            Dim param4 As IGPParameter = CType(m_paramvalues.Element(3), IGPParameter)
            Dim uniqueid As String

            m_value = param4.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            uniqueid = m_value.GetAsText()

            Dim param5 As IGPParameter = CType(m_paramvalues.Element(4), IGPParameter)

            m_value = param5.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            Dim spider_link As String = m_value.GetAsText()

            Dim pGPSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when the OverwriteOutput environment is on, once
            ' the checks below have passed. Otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' m_value still holds the output parameter here, so this existence test must come
            ' before parameter 5 overwrites it.
            If m_gpUtilities2.Exists(m_value) Then

                If pGPSettings.OverwriteOutput Then
                    pOutVal = m_value
                Else
                    ' Without overwrite enabled, an existing output ends the run before parameters
                    ' 5 to 7 are read.
                    message.AddError(2, spider_link & ResourceLoader.GetString(153605))
                    Exit Sub
                End If

            End If

            Dim param6 As IGPParameter = CType(m_paramvalues.Element(5), IGPParameter)
            m_value = param6.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            ' The cast to IGPBoolean throws into the Catch if the value is not a boolean; the same
            ' holds for parameter 6.
            fieldname = CType(m_value, IGPBoolean)
            checksplit = fieldname.Value

            Dim param7 As IGPParameter = CType(m_paramvalues.Element(6), IGPParameter)
            m_value = param7.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            fieldname = CType(m_value, IGPBoolean)
            splinetype = fieldname.Value

            Dim param8 As IGPParameter = CType(m_paramvalues.Element(7), IGPParameter)
            m_value = param8.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities2.UnpackGPValue(m_value)
            End If

            ' For example, text "2.5" gives 2.5, while an empty or non-numeric value gives 0.0
            ' instead of throwing.
            If IsNumeric(m_value.GetAsText()) Then
                splinetolerance = CDbl(m_value.GetAsText())
            Else
                splinetolerance = 0.0
            End If

            ' The sum over three LookupTables.Offsets entries must be 10. Otherwise a license
            ' error is shown and Execute ends without adding any geoprocessing message.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                NativeMethods.ShowLicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A failed extension checkout also ends the run before any existing output is touched.
            If KeyTable.CheckOutExtension(KeyTable.InstallationDirectory()) = False Then
                NativeMethods.ShowLicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                ' The warning naming the output is logged before deletion, so the messages record
                ' that it was replaced.
                message.AddWarning(spider_link & ResourceLoader.GetString(153542))
                m_gpUtilities2.Delete(pOutVal)
            End If

            'Performing the process
            Dim msg6 As String = ResourceLoader.GetString(155425)
            Dim PName As String = Me.DisplayName
            Dim appName As String = ResourceLoader.GetString(155480)
            Dim statusText As String
            Dim boolvalue As Boolean = True
            ' The progressor opens with the application name and the tool's display name.
            ' bProgressorShown lets the Catch close it only if it was opened.
            DialogHelper.SetProgressor(appName, PName, boolvalue)
            bProgressorShown = True

            ' All feature work happens in WriteSpiderDiagram. A Nothing result is the only failure
            ' signal checked here, and the returned class is not otherwise used.
            outputlayer = BufferBuilder.WriteSpiderDiagram(infeatureclass, uniquefield, xy_featureclass, uniqueid, spider_link, checksplit, splinetype, splinetolerance)

            If (outputlayer Is Nothing) Then
                ' On failure an error is added. The progressor then gets a status update and a
                ' closing call with empty text and False.
                message.AddError(2, ResourceLoader.GetString(153836) & PName & msg6)
                appName = ResourceLoader.GetString(54021)
                boolvalue = True
                DialogHelper.SetProgressor(appName, PName, boolvalue)
                appName = ResourceLoader.GetString(54036)
                statusText = ""
                boolvalue = False
                DialogHelper.SetProgressor(appName, statusText, boolvalue)
                Exit Sub
            End If

            ' The success path mirrors the failure path: one update with a completion text, then
            ' the same closing call the Catch uses.
            statusText = ResourceLoader.GetString(54127)
            boolvalue = True
            DialogHelper.SetProgressor(statusText, PName, boolvalue)
            statusText = ResourceLoader.GetString(54036)
            appName = ""
            boolvalue = False
            DialogHelper.SetProgressor(statusText, appName, boolvalue)

        Catch
            ' Any exception from reading parameters, decoding layers or writing output is reported
            ' with its Err.Description.
            message.AddError(2, ResourceLoader.GetString(158204) & Err.Description)
            If bProgressorShown Then DialogHelper.SetProgressor(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
