' Places random points along the polylines of an input feature layer and writes them to a new
' point feature class, as a geoprocessing tool. The framework reads ParameterInfo for five
' parameters in a fixed order: input layer, output class, optional count field, optional point
' count and optional seed. It calls Validate while values are edited and Execute to run. Validate
' caches the definitions in pGPParams and derives the output schema from the input fields plus
' four added fields. Execute unpacks each value by position and passes all checks before deleting
' an existing output and calling FeatureClassFactory.CreateRandomPointsOnPolyline.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App
Namespace JalneVik
Public Class LORBEVANRandomPointsOnPolylines
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Scratch holder for whichever parameter value is being unpacked; Validate and Execute both
    ''' overwrite it on every step, so it carries nothing useful from one call to the next.
    ''' </summary>
    Private pEnumVar As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, built on the first Validate call and reused
    ''' afterwards; Execute declares a local of the same name for the runtime values, which hides
    ''' this field there.
    ''' </summary>
    Private pGPParams As IArray
    ''' <summary>
    ''' Shared helper for unpacking, decoding, existence checks, packing and deletion of
    ''' geoprocessing values in both Validate and Execute.
    ''' </summary>
    Private pUtilities As GPUtilities = New GPUtilitiesClass

#Region "IGPFunction Members"
    ''' <summary>
    ''' The setter discards its value, so the reported setting is read from NativeMethods on every
    ''' Get.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            CanRunInBackground = NativeMethods.IsBackgroundProcessingEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = Resources.LORBEVANRandomPointsOnPolylines__4
        End Get
    End Property

    ''' <summary>
    ''' The tool name object comes from NameFactory using a fixed numeric id, not from the Name
    ''' property below.
    ''' </summary>
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim nameId As Integer = 92
            IGPFunction_FullName = CType(NameFactory.CreateToolName(nameId), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1108
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory and the resource file name are joined with no separator
            ' added, so one of the two strings must supply it.
            IGPFunction_HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & Resources.CHM_function
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = Resources.LORBEVANRandomPointsOnPolylines__5
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = Resources.LORBEVANRandomPointsOnPolylines__1
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable; Execute repeats its own key checks before
        ' doing any work.
        IGPFunction_IsLicensed = KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a new array on every read. Validate and Execute address parameters by index, so the
    ''' order of the Add calls (0 input, 1 output, 2 field, 3 count, 4 seed) must not change. Any
    ''' exception yields Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pRFileUID As New UID
            Dim pParams As IArray
            Try
                ' This UID becomes the ControlCLSID of the count field parameter further down.
                pRFileUID.Value = Resources.LORBEVANRandomPointsOnPolylines__6
                pParams = New ArrayClass

                'Input FeatureClass 
                Dim pInputFC As IGPParameterEdit = New GPParameter
                Dim pFcDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only polyline layers pass the domain, so the input always has line geometry to
                ' place points on.
                pFcDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pInputFC.DataType = New GPFeatureLayerType
                pInputFC.Domain = pFcDomain
                pInputFC.Value = New GPFeatureLayer
                pInputFC.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInputFC.DisplayName = Resources.LORBEVANRandomPointsOnPolylines__7
                pInputFC.Name = Resources.LORBEVANRandomPointsOnPolylines__8
                pInputFC.Enabled = True
                pInputFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pInputFC)

                'Output Feature Class 
                Dim pOutputFC As IGPParameterEdit = New GPParameter
                ' The output starts as an empty dataset element; Validate later fills in its point
                ' shape type and field list.
                pOutputFC.DataType = New DEFeatureClassType
                pOutputFC.Value = New DEFeatureClass
                pOutputFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutputFC.DisplayName = Resources.LORBEVANRandomPointsOnPolylines__9
                pOutputFC.Enabled = True
                pOutputFC.Name = Resources.LORBEVANRandomPointsOnPolylines__10
                pOutputFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pOutputFC)

                ' Unique ID Field
                Dim pUniqueField As IGPParameterEdit = New GPParameter
                pUniqueField.DataType = New FieldType
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                ' Restricts the field chooser to the four numeric types. Validate repeats this
                ' check by enum order for typed-in names.
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pUniqueField.Domain = CType(fieldDomain, IGPDomain)
                pUniqueField.Value = New Field
                pUniqueField.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pUniqueField.DisplayName = Resources.LORBEVANRandomPointsOnPolylines__11
                pUniqueField.Enabled = True
                ' The dependency name must equal the input parameter's Name, so the field list
                ' follows the chosen layer.
                pUniqueField.AddDependency(Resources.LORBEVANRandomPointsOnPolylines__8)
                pUniqueField.Name = Resources.LORBEVANRandomPointsOnPolylines__12
                pUniqueField.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pUniqueField.ControlCLSID = pRFileUID
                pParams.Add(pUniqueField)

                'number of random points 
                Dim pPointnumber As IGPParameterEdit = New GPParameter
                ' Declared as a double, but Execute converts the text with CInt, which rounds to
                ' even: 2.5 becomes 2 and 7.5 becomes 8.
                pPointnumber.DataType = New GPDoubleType
                pPointnumber.Value = New GPDouble
                pPointnumber.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pPointnumber.DisplayName = Resources.LORBEVANRandomPointsOnPolylines__13
                pPointnumber.Enabled = True
                pPointnumber.Name = Resources.LORBEVANRandomPointsOnPolylines__14
                pPointnumber.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                pParams.Add(pPointnumber)
                'random seed 
                Dim pRadomSeed As IGPParameterEdit = New GPParameter
                ' Also a double, and also rounded with CInt in Execute before it is used as the
                ' seed.
                pRadomSeed.DataType = New GPDoubleType
                pRadomSeed.Value = New GPDouble
                pRadomSeed.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pRadomSeed.DisplayName = Resources.LORBEVANRandomPointsOnPolylines__15
                pRadomSeed.Enabled = True
                pRadomSeed.Name = Resources.LORBEVANRandomPointsOnPolylines__16
                pRadomSeed.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParams.Add(pRadomSeed)

                ParameterInfo = pParams
            Catch
                ParameterInfo = Nothing
                Exit Property
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's InternalValidate first for standard checks, then applies tool rules to
    ''' each non-empty value. A message index equals its parameter index, so ReplaceError(iParamID,
    ''' 2, ...) turns that parameter's message into an error.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGpMessages As IGPMessages = New GPMessages
        Dim pGPParam As IGPParameter
        Dim pGPMessage As IGPMessage
        Dim iParamID As Integer
        Try
            NativeMethods.Initialize()
            ' Definitions are cached on first use. If ParameterInfo returned Nothing, the Count
            ' call below throws and the catch reports the failure.
            If pGPParams Is Nothing Then pGPParams = ParameterInfo
            'first call InternalValidate
            pGpMessages = pUtilities.InternalValidate(pGPParams, paramvalues, updateValues, True, envMgr)
            Dim pParam As IGPParameter
            For iParamID = 0 To pGPParams.Count - 1
                pGPParam = pGPParams.Element(iParamID)
                pParam = paramvalues.Element(iParamID)
                ' UnpackGPValue unwraps variables, so the checks below see the underlying value.
                pEnumVar = pUtilities.UnpackGPValue(pParam)
                pGPMessage = pGpMessages.GetMessage(iParamID)
                If Not pEnumVar.IsEmpty Then
                    If iParamID = 0 Then
                        'input featureclass 
                        If pUtilities.Exists(pEnumVar) Then
                            Dim featureClass As String = pEnumVar.GetAsText
                            If featureClass.Contains(":\") Then featureClass = PathNormalizer.RemoveQuotesIfAny(featureClass)
                        End If
                    ElseIf iParamID = 1 Then
                        'output feature class 
                        Dim outputFC As String = pEnumVar.GetAsText
                        If outputFC.Contains(":\") Then outputFC = PathNormalizer.RemoveQuotesIfAny(outputFC)
                        ' Derives the workspace kind from the output name; an empty result means
                        ' no schema is built for the output on this pass.
                        Dim outputWorkspace As String = FieldHelper.GetWorkspaceFromObjectName(outputFC)
                        If outputWorkspace <> String.Empty Then
                            Dim inputParam As IGPParameter = paramvalues.Element(0)
                            Dim inputFeatureclass As IGPValue = pUtilities.UnpackGPValue(inputParam)
                            Dim inputFC As IDETable = pUtilities.DecodeDETable(inputFeatureclass)
                            ' If the input cannot be decoded yet, the messages are returned as
                            ' they stand and later parameters get no tool checks on this pass.
                            If inputFC Is Nothing Then Return pGpMessages
                            Dim inputDEFeatureClass As IDEFeatureClass = CType(inputFC, IDEFeatureClass)
                            Dim fieldList As IFieldsEdit = CType(inputFC.Fields, IFieldsEdit)
                            ' The input's field list is cloned so the edits below leave the input
                            ' schema untouched.
                            Dim clone As IClone = CType(fieldList, IClone)
                            Dim cloneFieldList As IFieldsEdit = CType(clone.Clone, IFieldsEdit)
                            Dim newFieldList As IFields = Nothing
                            ' The three workspace kinds are told apart by resource strings. The
                            ' first drops standard fields, the next two drop non-standard ones
                            ' after a name check, and any other kind makes the output an error.
                            If outputWorkspace = Resources.LORBEVANRandomPointsOnPolylines__40 Then
                                newFieldList = FieldHelper.FcsEliminateStandardFields(CType(cloneFieldList, IFields), Nothing)
                            ElseIf outputWorkspace = Resources.LORBEVANRandomPointsOnPolylines__41 Or outputWorkspace = Resources.LORBEVANRandomPointsOnPolylines__42 Then
                                Dim validNames As Boolean = True
                                ' The check applies only when the helper returns True; validNames
                                ' is filled by reference, and only a False there stops validation.
                                If FieldHelper.FcsHasValidFieldNames(outputFC, validNames) Then
                                    If Not validNames Then
                                        pGpMessages.ReplaceError(iParamID, 2, pGPParam.DisplayName & Resources.LORBEVANRandomPointsOnPolylines__17)
                                        Return pGpMessages
                                    End If
                                End If
                                newFieldList = FieldHelper.FcsEliminateNonStandardFields(CType(cloneFieldList, IFields))
                            Else
                                pGpMessages.ReplaceError(iParamID, 2, pGPParam.DisplayName & Resources.LORBEVANRandomPointsOnPolylines__18)
                                Return pGpMessages
                            End If
                            ' When a helper returns Nothing, the unfiltered clone is kept as the
                            ' output field list.
                            If Not newFieldList Is Nothing Then
                                cloneFieldList = CType(newFieldList, IFieldsEdit)
                            End If
                            Dim fieldIndex As Long = 0
                            Dim field As IFieldEdit
                            ' Four fields are appended only when absent: one integer and three
                            ' doubles. If the input already has a field of the same name, that
                            ' field and its type are kept.
                            fieldIndex = cloneFieldList.FindField(Resources.LORBEVANRandomPointsOnPolylines__19)
                            If fieldIndex = -1 Then
                                field = New Field
                                field.Name = Resources.LORBEVANRandomPointsOnPolylines__19
                                field.Type = esriFieldType.esriFieldTypeInteger
                                cloneFieldList.AddField(field)
                            End If
                            fieldIndex = cloneFieldList.FindField(Resources.LORBEVANRandomPointsOnPolylines__20)
                            If fieldIndex = -1 Then
                                field = New Field
                                field.Name = Resources.LORBEVANRandomPointsOnPolylines__20
                                field.Type = esriFieldType.esriFieldTypeDouble
                                cloneFieldList.AddField(field)
                            End If
                            fieldIndex = cloneFieldList.FindField(Resources.LORBEVANRandomPointsOnPolylines__21)
                            If fieldIndex = -1 Then
                                field = New Field
                                field.Name = Resources.LORBEVANRandomPointsOnPolylines__21
                                field.Type = esriFieldType.esriFieldTypeDouble
                                cloneFieldList.AddField(field)
                            End If
                            fieldIndex = cloneFieldList.FindField(Resources.LORBEVANRandomPointsOnPolylines__22)
                            If fieldIndex = -1 Then
                                field = New Field
                                field.Name = Resources.LORBEVANRandomPointsOnPolylines__22
                                field.Type = esriFieldType.esriFieldTypeDouble
                                cloneFieldList.AddField(field)
                            End If
                            ' The output value is cloned, set to point shape, given the new field
                            ' list and packed back into paramvalues element 1, so the dialog and
                            ' any chained tools see the output schema before it exists.
                            clone = CType(pEnumVar, IClone)
                            Dim outputFeatureclass As IGPValue = CType(clone.Clone, IGPValue)
                            Dim outputFeatureClassToCreate As IDEFeatureClass = CType(outputFeatureclass, IDEFeatureClass)
                            outputFeatureClassToCreate.ShapeType = esriGeometryType.esriGeometryPoint
                            Dim outputDETable As IDETable = CType(outputFeatureClassToCreate, IDETable)
                            outputDETable.Fields = cloneFieldList
                            outputFeatureclass = CType(outputDETable, IGPValue)
                            pUtilities.PackGPValue(outputFeatureclass, pParam)
                        End If
                    ElseIf iParamID = 2 Then
                        'input ID field 

                        Dim fieldName As String = pEnumVar.GetAsText

                        ' The count field must exist in the input and be numeric. The input is
                        ' read from paramvalues, not from the cached definitions.
                        Dim inputFeatureclassParam As IGPParameter = paramvalues.Element(0)
                        Dim inputFeatureclass As IGPValue = pUtilities.UnpackGPValue(inputFeatureclassParam)
                        If pUtilities.Exists(inputFeatureclass) Then

                            Dim inputTable As IDETable = pUtilities.DecodeDETable(inputFeatureclass)
                            If inputTable Is Nothing Then Return pGpMessages

                            Dim fieldIndex As Integer = inputTable.Fields.FindField(fieldName)
                            If fieldIndex <> -1 Then
                                Dim field As IField = inputTable.Fields.Field(fieldIndex)
                                ' Relies on the esriFieldType order, where SmallInteger, Integer,
                                ' Single and Double come first. A String field is larger than
                                ' Double and gets the non-numeric error.
                                If field.Type > esriFieldType.esriFieldTypeDouble Then
                                    pGpMessages.ReplaceError(iParamID, 2, pGPParam.Name & Resources.LORBEVANRandomPointsOnPolylines__23)
                                End If
                            Else
                                ' A name the input does not contain, such as one left over after
                                ' the layer changed, gets a separate error.
                                pGpMessages.ReplaceError(iParamID, 2, pGPParam.Name & Resources.LORBEVANRandomPointsOnPolylines__24)
                            End If
                        End If

                    ElseIf iParamID = 3 Then
                        'point number 
                        If pEnumVar.GetAsText < 0 Then
                            ' Only counts below zero are rejected here; zero passes and is handled
                            ' by Execute, which needs either a field or a nonzero count.
                            pGpMessages.ReplaceError(iParamID, 2, pGPParam.DisplayName & Resources.LORBEVANRandomPointsOnPolylines__25)
                        End If
                    End If
                End If
            Next
            IGPFunction_Validate = pGpMessages
        Catch ex As Exception
            ' Any exception becomes one error wrapping Err.Description, and the messages gathered
            ' so far are returned with it.
            pGpMessages.AddError(2, Resources.LORBEVANRandomPointsOnPolylines__26 & Err.Description & Resources.LORBEVANRandomPointsOnPolylines__27)
            IGPFunction_Validate = pGpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads values by position, checks overwrite, the count or field rule and the key before any
    ''' side effect, then deletes an existing output, creates the points and reports the outcome in
    ''' dialogs.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Set once the progress dialog is opened, so the catch closes it only when it was actually
        ' shown.
        Dim bShown As Boolean = False
        Try
            ' A local pGPParams holds the runtime values; the field keeps the cached definitions.
            Dim pGPParams As IArray = paramvalues
            Dim pGPParam As IGPParameter = pGPParams.Element(0)
            pEnumVar = pGPParam.Value
            Dim pGpGeoprocessor As IGeoProcessorSettings
            'The object inside a GPVariable's wrapped GPValue object is a GPString object  
            'Not a string. Check for a GPVariable call UnPackGPValue to get the string 
            If TypeOf pEnumVar Is IGPVariable Then pEnumVar = pUtilities.UnpackGPValue(pEnumVar)
            Dim pFC As IFeatureClass = Nothing
            ' DecodeFeatureLayer fills pFC by reference with the feature class behind the input
            ' layer.
            pUtilities.DecodeFeatureLayer(pEnumVar, pFC, Nothing)
            Dim outputFC As IFeatureClass
            pGPParam = pGPParams.Element(1)
            pEnumVar = pGPParam.Value
            If TypeOf pEnumVar Is IGPVariable Then pEnumVar = pUtilities.UnpackGPValue(pEnumVar)
            'The object inside a GPVariable's wrapped GPValue object is a GPString object  
            'Not a string. Check for a GPVariable call UnPackGPValue to get the string 
            Dim outputdata As String = pEnumVar.GetAsText()
            pGpGeoprocessor = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when overwrite is enabled in the environment,
            ' once the checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output without overwrite enabled ends the run with an error and leaves
            ' the data as it was.
            If pUtilities.Exists((pEnumVar)) Then
                If pGpGeoprocessor.OverwriteOutput = True Then
                    ' Kept for deletion later, so a run that fails a later check does not remove
                    ' the old output.
                    pOutVal = pEnumVar
                Else
                    message.AddError(2, outputdata & Resources.LORBEVANRandomPointsOnPolylines__29)
                    Exit Sub
                End If
            End If
            pGPParam = pGPParams.Element(2)
            pEnumVar = pGPParam.Value
            If TypeOf pEnumVar Is IGPVariable Then pEnumVar = pUtilities.UnpackGPValue(pEnumVar)
            Dim uniqueField As String = ""
            ' The text is trimmed, so a name made only of spaces counts as no field.
            If Not pEnumVar.IsEmpty Then uniqueField = Trim(pEnumVar.GetAsText)
            'The object inside a GPVariable's wrapped GPValue object is a GPString object  
            'Not a string. Check for a GPVariable call UnPackGPValue to get the string 
            pGPParam = pGPParams.Element(3)
            pEnumVar = pGPParam.Value
            If TypeOf pEnumVar Is IGPVariable Then pEnumVar = pUtilities.UnpackGPValue(pEnumVar)
            Dim pointsNumber As Integer = 0
            ' Text that is not a number makes CInt throw, and the catch reports it; a decimal such
            ' as 3.5 rounds to 4.
            If Not pEnumVar.IsEmpty Then pointsNumber = CInt(pEnumVar.GetAsText)
            'The object inside a GPVariable's wrapped GPValue object is a GPString object  
            'Not a string. Check for a GPVariable call UnPackGPValue to get the string 

            If uniqueField = "" And pointsNumber = 0 Then
                ' At least one of a count field or a nonzero count is required. When neither is
                ' given, the tool stops here, before any existing output is deleted.
                message.AddError(2, Resources.LORBEVANRandomPointsOnPolylines__30)
                Exit Sub
            End If

            pGPParam = pGPParams.Element(4)
            pEnumVar = pGPParam.Value
            If TypeOf pEnumVar Is IGPVariable Then pEnumVar = pUtilities.UnpackGPValue(pEnumVar)
            Dim seed As Double
            ' An empty seed leaves seed at 0. Otherwise the text is rounded by CInt and stored
            ' back into a Double.
            If Not pEnumVar.IsEmpty Then seed = CInt(pEnumVar.GetAsText)

            ' Sums three lookup table entries and compares the total with a fixed value. A
            ' mismatch shows a key error dialog and returns without adding a geoprocessing
            ' message.
            Dim sKey As Integer = 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)
            If sKey <> 10 Then
                Dim keyMessageShown As Boolean = NativeMethods.ShowKeyError(Resources.LORBEVANRandomPointsOnPolylines__38)
                Return
            End If
            ' The second gate checks the stored key; a failure also returns after the dialog and
            ' adds no message.
            If Not KeyTable.IsValidKey(KeyTable.GetKey()) Then
                Dim keyErrorShown As Boolean = NativeMethods.ShowKeyError(Resources.LORBEVANRandomPointsOnPolylines__38)
                Return
            End If

            ' This is the only place an existing output is deleted: after every gate has passed,
            ' with a warning recorded first.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputdata & Resources.LORBEVANRandomPointsOnPolylines__28)
                pUtilities.Delete(pOutVal)
            End If

            Dim descName As String = Resources.LORBEVANRandomPointsOnPolylines__31
            Dim descDisplay As String = Me.DisplayName
            Dim cmt As String = Resources.LORBEVANRandomPointsOnPolylines__32
            Dim sessionSafetysw As Boolean = True
            Dim emptyText As String

            ' Opens the progress dialog. Every path from here, success, failure or exception, ends
            ' with the closing call that uses resource 39.
            Dim show As Boolean = DialogHelper.ShowOnce(cmt, descDisplay, sessionSafetysw)
            bShown = True

            ' The point count fills two positional slots with 0 between them; the count field and
            ' seed go by name, and an empty field name is passed through as empty.
            outputFC = FeatureClassFactory.CreateRandomPointsOnPolyline(pFC, outputdata, "", pointsNumber, 0, pointsNumber, descName, sIdField:=uniqueField, vSeed:=seed)

            ' A Nothing result means creation failed. An error naming the tool is added, then a
            ' failure text is shown before the closing call.
            If outputFC Is Nothing Then
                message.AddError(2, Resources.LORBEVANRandomPointsOnPolylines__33 & descDisplay & descName)
                cmt = Resources.LORBEVANRandomPointsOnPolylines__34
                sessionSafetysw = True
                show = DialogHelper.ShowOnce(cmt, descDisplay, sessionSafetysw)
                cmt = Resources.LORBEVANRandomPointsOnPolylines__39
                emptyText = ""
                sessionSafetysw = False
                show = DialogHelper.ShowOnce(cmt, emptyText, sessionSafetysw)
            Else
                ' On success only the dialog text differs; no geoprocessing message is added for a
                ' result that was created.
                cmt = Resources.LORBEVANRandomPointsOnPolylines__35
                sessionSafetysw = True
                show = DialogHelper.ShowOnce(cmt, descDisplay, sessionSafetysw)
                cmt = Resources.LORBEVANRandomPointsOnPolylines__39
                emptyText = ""
                sessionSafetysw = False
                show = DialogHelper.ShowOnce(cmt, emptyText, sessionSafetysw)
            End If
        Catch ex As Exception
            ' Reports the exception text. When the progress dialog was opened, it is closed with
            ' the same call the normal paths use.
            message.AddError(2, Resources.LORBEVANRandomPointsOnPolylines__37 & Err.Description)
            If bShown Then DialogHelper.ShowOnce(Resources.LORBEVANRandomPointsOnPolylines__39, "", False)
        End Try
    End Sub
#End Region
End Class
End Namespace
