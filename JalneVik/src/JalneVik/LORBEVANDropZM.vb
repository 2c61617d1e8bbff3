' Implements a two-parameter geoprocessing tool that takes an input feature layer and creates an
' output feature class from it. ParameterInfo declares the parameters, with the input layer at
' index 0 and the output feature class at index 1. Validate checks that the input is an SDE
' feature class or raster catalog, or a dataset with M or Z values. It then derives the output
' schema and packs it back into the output value. Execute checks overwrite and licensing, then
' builds the output through FeatureClassBuilder2, and both methods reuse _inputpoints as scratch
' for each parameter they read.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
Public Class LORBEVANDropZM
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Scratch slot for the parameter value currently being read; Validate and Execute both
    ''' overwrite it per parameter, so after Execute it holds the output value.
    ''' </summary>
    Dim _inputpoints As IGPValue
    ''' <summary>
    ''' Declared parameter list, filled lazily by the first Validate; Validate indexes paramvalues
    ''' in step with it, so paramvalues needs at least as many elements.
    ''' </summary>
    Dim _ParameterInfo As IArray
    ''' <summary>
    ''' One utilities instance shared by every unpack, decode, exists, pack and delete call in this
    ''' class.
    ''' </summary>
    Dim gpUtilities As IGPUtilities = New GPUtilitiesClass()

    ''' <summary>
    ''' The getter defers to NativeMethods; the setter discards its value, so assigning this
    ''' property changes nothing.
    ''' </summary>
    Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundProcessingEnable()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(38798)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.CreetUIDByString(100)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            ' Help topic id read from the file returned by HelpFile.
            Return 1036
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The directory path and the resource string are joined with no separator added, so
            ' any separator must come from one of them.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(161022)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(5733)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        'Return Nothing to have the default renderer, otherwise define your own.
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Execute repeats its own license checks, so a True here does not by itself let a run
        ' proceed.
        Return KeyTable.Licensed()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Any exception while building the list returns Nothing; _ParameterInfo then stays
            ' Nothing and Validate's catch reports the failure, and the next Validate tries again.
            Try
                '0 Input Features
                Dim inputfeatures As IArray = New ArrayClass()

                Dim parameter As IGPParameterEdit

                parameter = New GPParameterClass()
                parameter.DataType = New GPFeatureLayerTypeClass()
                parameter.Value = New GPFeatureLayer()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153949)
                parameter.Name = ResourceLoader.GetString(153976)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                inputfeatures.Add(parameter)

                '1 Output  Features
                Dim outputFeatures As IGPParameterEdit = New GPParameterClass()

                ' The output is typed as a DE feature class so Validate can set its fields, shape
                ' type and Z/M flags before it exists.
                outputFeatures.DataType = New DEFeatureClassTypeClass()

                outputFeatures.Value = New DEFeatureClass()
                outputFeatures.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                outputFeatures.DisplayName = ResourceLoader.GetString(154003)
                outputFeatures.Enabled = True
                outputFeatures.Name = ResourceLoader.GetString(154044)
                outputFeatures.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                inputfeatures.Add(outputFeatures)

                Return inputfeatures
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks first, then adds tool-specific checks per parameter; an Exit For
    ''' skips every later parameter, so a failing input leaves the output schema unbuilt.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim fc As IFeatureClass = Nothing
        Dim OutFC As IFeatureClass = Nothing
        Dim ii As Integer
        Dim param As IGPParameter
        Dim declaredParam As IGPParameter

        Dim message As IGPMessage
        Dim validateMsgs As IGPMessages = New GPMessagesClass()

        Dim fc1 As IDEFeatureClass
        Dim outPath As String = String.Empty

        Try
            NativeMethods.HideNoWorkException()

            ' The parameter list is built only once. Execute reads the run-time values from a
            ' local array, so a Validate after that still uses this list.
            If _ParameterInfo Is Nothing Then
                _ParameterInfo = ParameterInfo
            End If

            ' InternalValidate yields one message per parameter index; ReplaceError below
            ' overwrites the message at that same index.
            validateMsgs = gpUtilities.InternalValidate(_ParameterInfo, paramvalues, updateValues, True, envMgr)

            For ii = 0 To _ParameterInfo.Count - 1
                param = _ParameterInfo.Element(ii)
                declaredParam = paramvalues.Element(ii)

                ' Unpacks the run-time value from paramvalues, not the declared parameter.
                _inputpoints = gpUtilities.UnpackGPValue(declaredParam)

                message = validateMsgs.GetMessage(ii)
                ' Unset parameters get no custom checks and keep the message InternalValidate gave
                ' them.
                If Not _inputpoints.IsEmpty Then
                    If ii = 0 Then
                        Dim FieldName As String
                        FieldName = _inputpoints.GetAsText

                        If FieldName.Contains(ResourceLoader.GetString(53818)) Then
                            FieldName = PathNormalizer.GetFullPathFromShapeFile(FieldName)
                        End If

                        ' An existing input is decoded to a feature class and must be an SDE
                        ' feature class or raster catalog, otherwise its message becomes an error.
                        If gpUtilities.Exists(_inputpoints) Then
                            gpUtilities.DecodeFeatureLayer(_inputpoints, fc, Nothing)
                            ' Code for SDE Geodatabase
                            If Not (NativeMethods.IsSDEFeatureClass(fc) Or NativeMethods.IsSDERasterCatalog(fc)) Then
                                validateMsgs.ReplaceError(ii, 2, param.DisplayName & ResourceLoader.GetString(161053))
                                Exit For
                            End If
                        Else
                            ' An input that does not exist yet but is a dataset value is accepted
                            ' only if it carries M or Z values.
                            If gpUtilities.IsDatasetType(_inputpoints) Then
                                fc1 = _inputpoints
                                If Not (fc1.HasM Or fc1.HasZ) Then
                                    validateMsgs.ReplaceError(ii, 2, param.DisplayName & ResourceLoader.GetString(161053))
                                    Exit For

                                End If
                            Else

                                ' AddError appends a new message instead of replacing index 0, and
                                ' the loop goes on to the output parameter.
                                validateMsgs.AddError(2, param.Name + ResourceLoader.GetString(161110))

                            End If
                        End If

                    ElseIf ii = 1 Then
                        'get path
                        Dim path As String
                        path = _inputpoints.GetAsText

                        If path.Contains(ResourceLoader.GetString(53818)) Then
                            path = PathNormalizer.GetFullPathFromShapeFile(path)
                        End If

                        Dim FolderPath As String
                        ' CheckFilePath returns a workspace kind that picks the field handling
                        ' below; an empty result leaves the output value untouched.
                        FolderPath = FieldHelper.CheckFilePath(path)
                        If Not FolderPath = String.Empty Then

                            ' get as dedatasetvalue
                            Dim pGValue As IGPValue
                            Dim paramInput As IGPParameter
                            ' Reads the input again from paramvalues; if it cannot be decoded as a
                            ' DE table the loop ends and the output gets no derived schema.
                            paramInput = paramvalues.Element(0)
                            pGValue = gpUtilities.UnpackGPValue(paramInput)
                            Dim pDEDtasetValue As IDETable = gpUtilities.DecodeDETable(pGValue)
                            If pDEDtasetValue Is Nothing Then
                                Exit For
                            End If
                            Dim DeFC As IDEFeatureClass
                            DeFC = pDEDtasetValue
                            Dim flds As IFieldsEdit = pDEDtasetValue.Fields

                            'make a copy
                            Dim clone As IClone
                            ' Works on a clone so the input's own field set is never changed.
                            clone = flds
                            Dim flds1 As IFieldsEdit = clone.Clone
                            Dim flds2 As IFields = Nothing
                            ' The first case adds geodesic ZM fields for a DE feature class, the
                            ' second covers shapefile-style targets, and any other kind is an
                            ' error for the output parameter.
                            Select Case FolderPath
                                Case ResourceLoader.GetString(62093)
                                    flds2 = FieldHelper.AddGeodesicZMfieldsDEFC(flds1, Nothing)
                                Case ResourceLoader.GetString(66182), ResourceLoader.GetString(62112)
                                    Dim strMessage As Boolean = True
                                    ' A shapefile target fails only when this check returns True
                                    ' and leaves strMessage False; otherwise the shapefile field
                                    ' variant is added.
                                    If FieldHelper.ISshppointsettingupexists(path, strMessage) Then
                                        If Not strMessage Then
                                            validateMsgs.ReplaceError(ii, 2, param.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    flds2 = FieldHelper.AddGeodesicZMfieldsShp(flds1)
                                Case Else
                                    validateMsgs.ReplaceError(ii, 2, param.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For

                            End Select

                            ' A Nothing from either field helper keeps the cloned fields
                            ' unchanged.
                            If flds2 IsNot Nothing Then
                                flds1 = flds2
                            End If


                            Dim fld As IFieldEdit
                            Dim indexfld As Long
                            ' FindField returns -1 when the field is absent, so the integer field
                            ' is added at most once.
                            indexfld = flds1.FindField(ResourceLoader.GetString(64580))
                            If indexfld = -1 Then
                                fld = New Field
                                fld.Name = ResourceLoader.GetString(64580)
                                fld.Type = esriFieldType.esriFieldTypeInteger
                                flds1.AddField(fld)
                            End If

                            ' Clones the output value so the derived schema goes into a new
                            ' object; it copies the input's shape type and clears Z and M before
                            ' the fields are attached.
                            clone = _inputpoints

                            Dim clonevalue As IGPValue
                            clonevalue = clone.Clone
                            fc1 = clonevalue
                            fc1.ShapeType = DeFC.ShapeType
                            fc1.HasZ = False
                            fc1.HasM = False
                            pDEDtasetValue = fc1
                            pDEDtasetValue.Fields = flds1
                            clonevalue = pDEDtasetValue
                            ' Writes the derived schema back into the output element of
                            ' paramvalues, where the caller sees it.
                            gpUtilities.PackGPValue(clonevalue, declaredParam)
                        End If
                    End If
                End If


            Next ii

            Return validateMsgs

        Catch ex As Exception
            ' The error text wraps Err.Description between two resource strings, and the messages
            ' gathered so far are still returned.
            validateMsgs.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
            Return validateMsgs
        End Try
    End Function

    ''' <summary>
    ''' Decodes the input, resolves the output path and overwrite rule, checks licensing, removes
    ''' any old output, then creates the new feature class and logs each outcome.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim fc As IFeatureClass = Nothing
        Dim OutFC As IFeatureClass

        Dim parameter As IGPParameter

        Dim path As String
        Dim fieldname As String
        Dim MsgTitle As String
        Dim bProgressOpen As Boolean = False
        Try

            ' From here on a local parameter list holds the run-time values; the field keeps the
            ' declared parameters.
            Dim _ParameterInfo As IArray = paramvalues

            parameter = paramvalues.Element(0)
            _inputpoints = parameter.Value

            ' A value may arrive wrapped in a variable, so it is unpacked before decoding; the
            ' same step repeats for the output.
            If TypeOf _inputpoints Is IGPVariable Then

                _inputpoints = gpUtilities.UnpackGPValue(_inputpoints)
            End If
            ' Fills fc with the input layer's feature class, which later serves as the source for
            ' the output.
            gpUtilities.DecodeFeatureLayer(_inputpoints, fc, Nothing)
            parameter = paramvalues.Element(1)

            _inputpoints = parameter.Value

            ' Get the output file from the second parameter
            If TypeOf _inputpoints Is IGPVariable Then
                _inputpoints = gpUtilities.UnpackGPValue(_inputpoints)
            End If

            path = _inputpoints.GetAsText()
            ' The environment manager is read through its settings interface only to learn whether
            ' overwriting is on.
            Dim gpsettings As IGeoProcessorSettings = envMgr
            ' This step runs before the license checks. An existing output is deleted when
            ' overwrite is on, but only after the license checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            If gpUtilities.Exists(_inputpoints) Then
                If gpsettings.OverwriteOutput = True Then
                    pOutVal = _inputpoints
                Else
                    ' This records an error and ends the run before any output is created.
                    message.AddError(2, path & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If
            ' Three LookupTables entries, the first counted twice, must total 10 and the platform
            ' must be licensed; otherwise the license notice is shown and the run ends before
            ' anything is deleted or created.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.HasValidLicenseAssaignForTools(ResourceLoader.GetString(148))
                Exit Sub
            Else
                If Not KeyTable.IsPlatformLicensed(KeyTable.GetPlatForm()) Then
                    NativeMethods.HasValidLicenseAssaignForTools(ResourceLoader.GetString(148))
                    Exit Sub
                End If
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(path & ResourceLoader.GetString(153542))
                ' A warning names the old output before it is deleted, so the log shows why it
                ' disappeared.
                gpUtilities.Delete(pOutVal)
            End If

            MsgTitle = ResourceLoader.GetString(155425)
            fieldname = Me.DisplayName
            DialogHelper.WriteMessageInLogFile(ResourceLoader.GetString(155480), fieldname, True)
            ' From here on the log has an opening entry, so the catch block must write the closing
            ' entry as well.
            bProgressOpen = True
            ' A Nothing result means creation failed: an error is added, a failure line and the
            ' closing line are logged, and the run ends.
            OutFC = FeatureClassBuilder2.CreateOutputFeatureClass(fc, path, ResourceLoader.GetString(54199))
            If OutFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) + fieldname + MsgTitle)
                DialogHelper.WriteMessageInLogFile(ResourceLoader.GetString(54021), fieldname, True)

                DialogHelper.WriteMessageInLogFile(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            DialogHelper.WriteMessageInLogFile(ResourceLoader.GetString(54127), fieldname, True)

            ' Closing log entry for a successful run, paired with the opening entry above.
            DialogHelper.WriteMessageInLogFile(ResourceLoader.GetString(54036), "", False)

        Catch ex As Exception
            ' Errors thrown before bProgressOpen is set add only the error message, since no log
            ' entry has been opened yet.
            message.AddError(2, ResourceLoader.GetString(161151) + Err.Description)
            If bProgressOpen Then DialogHelper.WriteMessageInLogFile(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
