' Defines a geoprocessing tool that takes a point, polyline or polygon feature layer and a
' calculation type chosen from a fixed list, then passes the feature class and the chosen type to
' DatasetChecker.CleanFCForProcessing. The host asks ParameterInfo for three parameter
' definitions, calls Validate as the user edits values, and calls Execute once to run. Validate
' checks that the chosen type suits the layer's geometry. It also adds the double fields that type
' needs to a copy of the input's description, so the derived output parameter shows the resulting
' schema. Validate and Execute both overwrite the shared input field, and Validate caches the
' parameter definitions in paramList on first use.
Option Explicit On
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the host can ask whether
''' the tool may run as a background process.
''' </summary>
Public Class LORBEVANCalculate
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch slot for the most recently unpacked parameter value. Validate and Execute each
    ''' overwrite it, so after either call it holds only the last value they touched and should not
    ''' be relied on between calls.
    ''' </summary>
    Private input As IGPValue
    ''' <summary>
    ''' Validate builds this from ParameterInfo only when it is Nothing. Execute reads the runtime
    ''' values from its own local array, so any later Validate on the same instance still uses the
    ''' parameter definitions.
    ''' </summary>
    Private paramList As IArray
    ''' <summary>
    ''' One GPUtilities instance serves every validation and execution on this tool object, for
    ''' unpacking, decoding and packing values.
    ''' </summary>
    Private gpUtil As GPUtilities = New GPUtilities

#Region "IGPTool Property Members"

    ''' <summary>
    ''' The getter asks NativeMethods each time it is read, and the setter's body is empty, so
    ''' assigning a value does not change what is reported.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Execute also uses this as the title for its status messages and as part of its failure error
    ''' text.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(9524)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.ToolName(2), IName)
        End Get
    End Property

    ''' <summary>
    ''' Help topic identifier used together with the file named by HelpFile.
    ''' </summary>
    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1137
        End Get
    End Property

    ''' <summary>
    ''' The resource string is appended directly to the application's directory path, with no
    ''' separator inserted here.
    ''' </summary>
    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(164375)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2101)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            'if a custom dialog has been prepared - return the CLSID here.
            'OR
            'return null will result in the standard tool dialog being loaded.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing leaves every parameter with the host's default rendering.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports the tool as licensed for every caller; no check is made here.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return True
    End Function

    ''' <summary>
    ''' Builds a fresh array of three parameter definitions on every read, in a fixed order that
    ''' Validate and Execute index by position: 0 is the input layer, 1 the calculation type, 2 the
    ''' derived output. If any step throws, the property returns Nothing instead of a partial list.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' This local array, not the class field, is filled and returned; Validate is what
                ' stores the result in the field.
                Dim paramList As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim domain1 As IGPFeatureClassDomain
                Dim param As IGPParameterEdit = New GPParameter
                domain1 = New GPFeatureClassDomain
                ' Only these three geometry types are accepted for the required input layer,
                ' matching the three branches Validate uses to pick the allowed calculation types.
                domain1.AddType(esriGeometryType.esriGeometryPolyline)
                domain1.AddType(esriGeometryType.esriGeometryPolygon)
                domain1.AddType(esriGeometryType.esriGeometryPoint)

                param.DataType = New GPFeatureLayerType
                param.Domain = domain1
                param.Value = New GPFeatureLayer

                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.GetString(153949)
                param.Name = ResourceLoader.GetString(153976)
                param.Enabled = True

                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramList.Add(param)

                ' Second definition: the required calculation type, entered as a string and
                ' restricted by the coded value domain built below.
                param = New GPParameter
                param.DataType = New GPStringType
                param.Value = New GPString
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.GetString(164412)
                param.Enabled = True
                param.Name = ResourceLoader.GetString(164441)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Depending on the first parameter's name makes the host revalidate this choice
                ' whenever the input layer changes, which matters because the allowed types depend
                ' on that layer's geometry.
                param.AddDependency(ResourceLoader.GetString(153976))

                Dim sTypeDomain As IGPCodedValueDomain
                ' Ten coded values, each using the same resource string as code and as name. The
                ' text that Validate and Execute read back with GetAsText is therefore the very
                ' resource string Validate compares against.
                sTypeDomain = New GPCodedValueDomain
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55198), ResourceLoader.GetString(55198))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55185), ResourceLoader.GetString(55185))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55110), ResourceLoader.GetString(55110))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55125), ResourceLoader.GetString(55125))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55136), ResourceLoader.GetString(55136))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55153), ResourceLoader.GetString(55153))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55170), ResourceLoader.GetString(55170))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(54860), ResourceLoader.GetString(54860))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55207), ResourceLoader.GetString(55207))
                sTypeDomain.AddStringCode(ResourceLoader.GetString(55210), ResourceLoader.GetString(55210))
                param.Domain = sTypeDomain

                paramList.Add(param)

                ' Third definition: a derived output the user never sets. Validate fills it with a
                ' copy of the input description carrying the extra fields for the chosen type.
                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ResourceLoader.GetString(154003)
                param.Enabled = True
                param.Name = ResourceLoader.GetString(154044)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeDerived

                paramList.Add(param)
                Return paramList
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework checks, then walks the parameters in ascending index order. Index 0
    ''' records the input's geometry kind in sSubmission; index 1 checks the chosen type against
    ''' that kind and rebuilds the derived output's schema. The order matters because index 1 reads
    ''' state set at index 0. If the input is empty, sSubmission keeps String.Empty and
    ''' FirstParamValue stays Nothing, so the schema step is skipped.
    ''' </summary>
    Private Function IGPFunction2_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim OutputFC2 As IFeatureClass = Nothing
        Dim gpMessages As IGPMessages = New GPMessages
        Dim FirstParamValue As IGPValue = Nothing
        Dim sSubmission As String = String.Empty
        Try
            ' Any exception this environment check raises goes to the Catch at the end and is
            ' reported as a single error.
            NativeMethods.CheckEnvironment()
            ' Parameter definitions are built once per tool instance and reused on later
            ' validations.
            If paramList Is Nothing Then paramList = Me.ParameterInfo
            ' The framework's own validation produces the message list, indexed like the
            ' parameters; the loop below may replace individual entries with its own errors.
            gpMessages = gpUtil.InternalValidate(paramList, paramvalues, updateValues, True, envMgr)
            Dim i As Integer
            For i = 0 To paramList.Count - 1
                Dim param As IGPParameter = CType(paramList.Element(i), IGPParameter)
                ' paramvalues is indexed in the same order as the definitions, so element i is the
                ' value for definition i.
                Dim gpValue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                ' UnpackGPValue resolves the parameter to its underlying value so that IsEmpty and
                ' GetAsText see the actual data.
                input = gpUtil.UnpackGPValue(gpValue)
                Dim currentMessage As IGPMessage = Nothing
                currentMessage = gpMessages.GetMessage(i)
                If Not input.IsEmpty Then
                    Select Case i
                        Case 0
                            ' Kept for the index-1 branch, which clones it to build the derived
                            ' output.
                            FirstParamValue = input
                            ' An existing dataset is opened through the layer to read its shape
                            ' type. Otherwise the value is cast to a data element description,
                            ' which carries a shape type without the data existing. The cast
                            ' throws for any other value type, and the Catch reports that.
                            If gpUtil.Exists(input) Then
                                Dim pathText As String = input.GetAsText()
                                If pathText.Contains(ResourceLoader.GetString(53818)) Then
                                    pathText = PathNormalizer.EndProcessGDB(pathText)
                                End If
                                ' DecodeFeatureLayer fills OutputFC2 through its ByRef argument;
                                ' the shape type tested next comes from that feature class.
                                gpUtil.DecodeFeatureLayer(input, OutputFC2, Nothing)
                                ' The geometry kind is stored as one of three resource strings so
                                ' the Select Case on the next parameter can match it. Any other
                                ' shape type leaves sSubmission unchanged.
                                If OutputFC2.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                    sSubmission = ResourceLoader.GetString(9338)
                                ElseIf OutputFC2.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                    sSubmission = ResourceLoader.GetString(9171)
                                ElseIf OutputFC2.ShapeType = esriGeometryType.esriGeometryPoint Then
                                    sSubmission = ResourceLoader.GetString(16459)
                                End If
                            Else
                                Dim DEfc As IDEFeatureClass = CType(input, IDEFeatureClass)
                                If DEfc.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                    sSubmission = ResourceLoader.GetString(9338)
                                ElseIf DEfc.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                    sSubmission = ResourceLoader.GetString(9171)
                                ElseIf DEfc.ShapeType = esriGeometryType.esriGeometryPoint Then
                                    sSubmission = ResourceLoader.GetString(16459)
                                End If
                            End If
                        ' The type check below only replaces this parameter's message; the schema
                        ' step after it still runs for whatever type was chosen.
                        Case 1
                            Dim sField As String = input.GetAsText
                            ' Each geometry kind has its own list of accepted types. Points accept
                            ' resources 54860, 55207 and 55210. Polylines accept 55110, 55125,
                            ' 55136 and 55185. Polygons accept those four plus 55153, 55170 and
                            ' 55198. For example, a polyline layer with 55198 chosen falls into
                            ' the Else branch and gets the rejection message.
                            Select Case sSubmission
                                Case ResourceLoader.GetString(16459)
                                    ' The empty Then branch keeps the framework's message for
                                    ' accepted types; only rejections are replaced.
                                    If sField = ResourceLoader.GetString(54860) Or sField = ResourceLoader.GetString(55207) Or sField = ResourceLoader.GetString(55210) Then

                                    Else
                                        ' Replacing rather than adding keeps one message per
                                        ' parameter index, with the parameter's name prefixed to
                                        ' the shared rejection text.
                                        gpMessages.ReplaceError(i, 2, param.Name & ResourceLoader.GetString(164460))
                                    End If
                                Case ResourceLoader.GetString(9338)
                                    If sField = ResourceLoader.GetString(55110) Or sField = ResourceLoader.GetString(55125) Or sField = ResourceLoader.GetString(55136) Or sField = ResourceLoader.GetString(55185) Then

                                    Else
                                        gpMessages.ReplaceError(i, 2, param.Name & ResourceLoader.GetString(164460))
                                    End If
                                Case ResourceLoader.GetString(9171)
                                    If sField = ResourceLoader.GetString(55110) Or sField = ResourceLoader.GetString(55125) Or sField = ResourceLoader.GetString(55136) Or sField = ResourceLoader.GetString(55153) Or sField = ResourceLoader.GetString(55170) Or sField = ResourceLoader.GetString(55185) Or sField = ResourceLoader.GetString(55198) Then

                                    Else
                                        gpMessages.ReplaceError(i, 2, param.Name & ResourceLoader.GetString(164460))
                                    End If
                            End Select
                            ' Skipped when the input was empty, since there is then no description
                            ' to extend.
                            If FirstParamValue IsNot Nothing Then
                                ' Working on a clone leaves the input parameter's own description
                                ' untouched when fields are added below.
                                Dim FirstParamValueClone As IClone = CType(FirstParamValue, IClone)
                                Dim ValueToPack As IGPValue = CType(FirstParamValueClone.Clone, IGPValue)
                                ' Decoding as a table gives access to its Fields collection. If
                                ' this yields Nothing, the output parameter is not repacked.
                                Dim qtable As IDETable = gpUtil.DecodeDETable(ValueToPack)
                                If qtable IsNot Nothing Then
                                    Dim qfields As IFieldsEdit = CType(qtable.Fields, IFieldsEdit)

                                    ' Each type adds one or two double fields whose names come
                                    ' from resources, for example 82348 and 82369 for 55136, but
                                    ' only 82458 for 55185. A field is added only when FindField
                                    ' returns -1, so a name already present on the input is not
                                    ' duplicated.
                                    Select Case sField
                                        Case ResourceLoader.GetString(55136)
                                            Dim newField As IFieldEdit
                                            ' FindField returns the field's index, or -1 when the
                                            ' name is absent; Loc1 is reused for the second
                                            ' lookup.
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82348))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82348)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                            Loc1 = qfields.FindField(ResourceLoader.GetString(82369))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82369)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55110)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82390))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82390)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                            Loc1 = qfields.FindField(ResourceLoader.GetString(82409))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82409)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55125)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82428))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82428)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                            Loc1 = qfields.FindField(ResourceLoader.GetString(82443))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82443)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55185)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82458))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82458)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55153)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82518))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82518)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                            Loc1 = qfields.FindField(ResourceLoader.GetString(82539))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82539)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55170)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82560))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82560)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                            Loc1 = qfields.FindField(ResourceLoader.GetString(82579))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82579)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55198)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82598))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82598)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(54860)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(8131))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(8131)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                            Loc1 = qfields.FindField(ResourceLoader.GetString(8140))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(8140)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55207)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82652))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82652)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                        Case ResourceLoader.GetString(55210)
                                            Dim newField As IFieldEdit
                                            Dim Loc1 As Long = qfields.FindField(ResourceLoader.GetString(82661))
                                            If Loc1 = -1 Then
                                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                                newField.Name = ResourceLoader.GetString(82661)
                                                newField.Type = esriFieldType.esriFieldTypeDouble
                                                qfields.AddField(newField)
                                            End If
                                    End Select
                                    ' Assigning the edited collection back makes the added fields
                                    ' part of the cloned description.
                                    qtable.Fields = qfields
                                    ' Index 2 is the derived output. Packing the clone into it
                                    ' lets the host show the output's schema, including the new
                                    ' fields, before Execute runs.
                                    Dim paramvalue2 As IGPParameter = CType(paramvalues.Element(2), IGPParameter)
                                    gpUtil.PackGPValue(ValueToPack, paramvalue2)

                                End If
                            End If
                        ' The derived output has no checks of its own here; it is only written
                        ' from the index-1 branch.
                        Case 2
                    End Select
                End If

            Next
            Return gpMessages
        Catch
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the layer and the chosen type by position, runs a consistency check, then delegates
    ''' all processing to DatasetChecker.CleanFCForProcessing. The outcome is reported through the
    ''' GP message list and through DialogHelper status messages. Exceptions do not leave the
    ''' method: they are turned into errors on message and the method returns normally.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim GetData As Boolean
        Dim prowCurrent As IFeatureClass = Nothing
        Dim bStatusShown As Boolean = False
        Try
            ' A local paramList holds the runtime values; the field keeps the parameter definitions.
            Dim paramList As IArray = paramvalues
            Dim param As IGPParameter = CType(paramList.Element(0), IGPParameter)
            input = param.Value
            ' Values that arrive as model variables are unpacked to their contents; a direct value
            ' is used as is.
            If TypeOf input Is IGPVariable Then
                input = gpUtil.UnpackGPValue(input)
            End If
            ' DecodeFeatureLayer fills prowCurrent through its ByRef argument; this feature class
            ' is what gets passed on for processing. The output parameter at index 2 is not read
            ' here.
            gpUtil.DecodeFeatureLayer(input, prowCurrent, Nothing)
            param = CType(paramList.Element(1), IGPParameter)
            input = param.Value
            If TypeOf input Is IGPVariable Then
                input = gpUtil.UnpackGPValue(input)
            End If
            ' The chosen type's text is the coded value defined in ParameterInfo, which is the
            ' resource string itself.
            Dim strSubmission As String = input.GetAsText
            ' Consistency check on three LookupTables entries. When twice entry 5 plus entries 2
            ' and 9 does not equal 10, a failure is reported through NativeMethods and execution
            ' jumps to Crash. No GP message is added and CleanFCForProcessing is not called.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim test As Boolean = NativeMethods.ReportFailure(ResourceLoader.GetString(148))
                GoTo Crash
            End If
            ' Title and Title1 are placed around the failure text if CleanFCForProcessing returns
            ' False.
            Dim Title As String = ResourceLoader.GetString(155425)
            Dim Title1 As String = DisplayName
            DialogHelper.UpdateMessages(ResourceLoader.GetString(155480), Title1, True)
            ' Set right after the opening status message so the Catch knows a closing message is
            ' due.
            bStatusShown = True
            ' The Boolean result alone decides between the error path and the success path below.
            GetData = DatasetChecker.CleanFCForProcessing(prowCurrent, strSubmission)
            ' Failure path: adds one error to the GP messages, then posts a failure status and the
            ' closing status message before jumping to Crash.
            If GetData = False Then
                message.AddError(2, ResourceLoader.GetString(153836) & Title1 & Title)
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54021), Title1, True)
                DialogHelper.UpdateMessages(ResourceLoader.GetString(54036), "", False)
                GoTo Crash
            Else
                ' Success path: posts a completion status followed by the same closing message
                ' used on the failure path.
                Dim ExitTest2 As Boolean = DialogHelper.UpdateMessages(ResourceLoader.GetString(54127), Title1, True)
                Dim matt As Boolean = DialogHelper.UpdateMessages(ResourceLoader.GetString(54036), "", False)
            End If
' Common exit for the early jumps; reaching it ends the Try with no further work.
Crash:
        Catch
            message.AddError(2, ResourceLoader.GetString(164541) & Err.Description)
            ' The closing status message is posted only if the opening one was, so a failure while
            ' reading the parameters posts no status messages at all.
            If bStatusShown Then DialogHelper.UpdateMessages(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

#End Region

End Class
End Namespace
