' Defines a geoprocessing tool with two required parameters: an input feature layer and an output
' feature class. Validate checks both values and fills the output's schema with a copy of the
' input's fields, adjusted for the kind of workspace the output path points to. Execute unpacks
' both values and checks whether the output already exists. It passes two gates before deleting
' any existing output, then shows a progress dialog and opens the output feature class from the
' decoded input. Both methods keep the current parameter value in one shared field and use one
' shared GPUtilities instance.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App
Namespace JalneVik
''' <summary>
''' The IGPFunction members describe the tool to the geoprocessing framework, and IGPToolBackground
''' reports whether it may run in the background.
''' </summary>
Public Class LORBEVANFixGeometry
    Implements IGPFunction
    Implements IGPToolBackground
    ''' <summary>
    ''' Scratch slot for whichever parameter value is being processed; Validate overwrites it on
    ''' every loop pass, and Execute ends with the output value in it.
    ''' </summary>
    Private m_inputFeatureClass As IGPValue
    ''' <summary>
    ''' Validate fills this with the parameter definitions on first use. Execute reads the runtime
    ''' values from a local array.
    ''' </summary>
    Private m_paramvarray As IArray
    ''' <summary>
    ''' One utilities object is shared by Validate and Execute for unpacking, packing, existence
    ''' checks, decoding and deletion.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    ''' <summary>
    ''' The setter discards its value, so each read asks NativeMethods afresh.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    ''' <summary>
    ''' Execute also uses this text as the description passed to the progress dialog.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            DisplayName = "Fix Broken Features"
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return NameFactory.GetName(112)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            HelpContext = 1060
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is resolved against the application's own directory, while the
            ' metadata file below is given as a bare file name.
            HelpFile = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "TorvaRia2119_2final2.chm")
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            MetadataFile = "TorvaRia2119_2final2.xml"
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Name = "FixBrokenFeatures"
        End Get
    End Property
    ''' <summary>
    ''' Returning Nothing supplies no custom dialog class.
    ''' </summary>
    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            DialogCLSID = Nothing
        End Get
    End Property
    ''' <summary>
    ''' No parameter gets a custom renderer.
    ''' </summary>
    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        GetRenderer = Nothing
    End Function
    ''' <summary>
    ''' The licence answer comes entirely from KeyTable.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        IsLicensed = KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a fresh two-element array on every read: index 0 is the input layer and index 1 is
    ''' the output feature class. Validate and Execute both rely on this order.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim paramArr As IArray = New ArrayClass
                Dim param As IGPParameterEdit

                'parameter 0  inputFeatureClass
                param = New GPParameterClass
                With param
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input Feature Class"
                    .Name = "InputFeatureClass"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                paramArr.Add(param)
                'parameter 1  outputFeatureClass
                param = New GPParameterClass
                With param
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "OutputFeatureClass"
                    .Enabled = True
                    .Name = "OutputFeatureClass"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                paramArr.Add(param)

                ParameterInfo = paramArr
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessagesClass
        Try
            NativeMethods.FromStartup()

            ' The definitions are built once and reused on later Validate calls, so the schema
            ' changes packed below persist between validations.
            If m_paramvarray Is Nothing Then
                m_paramvarray = ParameterInfo
            End If
            ' The framework's base validation runs first; its messages are indexed per parameter,
            ' which lets ReplaceError use the loop index below.
            gpMessages = m_gpUtilities.InternalValidate(m_paramvarray, paramvalues, updateValues, True, envMgr)

            Dim parValue As IGPParameter
            Dim param As IGPParameter
            Dim param0 As IGPParameter
            Dim FClassOutput As IGPValue
            Dim FClassOutputPath As String
            Dim newGPValue As IGPValue
            Dim GPFClassOutput As IDEFeatureClass
            Dim deFClassOutput As IDEFeatureClass
            Dim geodatabaseName As String
            Dim inFieldsEdit As IFieldsEdit
            Dim outFields As IFields
            Dim field As IFieldEdit
            Dim fieldIndex As Long
            ' Assumes paramvalues has at least as many elements as the definition array, which is
            ' two.
            For intCount As Integer = 0 To m_paramvarray.Count - 1
                param = m_paramvarray.Element(intCount)
                param0 = paramvalues.Element(intCount)

                'Get the parameter value.

                m_inputFeatureClass = m_gpUtilities.UnpackGPValue(param0)
                Dim msg As IGPMessage = gpMessages.GetMessage(intCount)

                ' Empty values are skipped, so no schema is built until the output path has been
                ' entered.
                If Not m_inputFeatureClass.IsEmpty() Then
                    If intCount = 0 Then
                        ' verify if Input Feature Class exists
                        If CBool(m_gpUtilities.Exists(m_inputFeatureClass)) Then

                            FClassOutputPath = m_inputFeatureClass.GetAsText()
                            ' Paths carrying the "&Indexing" marker are normalised before use,
                            ' both here and for the output path below.
                            If FClassOutputPath.Contains("&Indexing") Then
                                FClassOutputPath = PathNormalizer.RemoveIndexingCharacters(FClassOutputPath)
                            End If

                        End If

                    ElseIf intCount = 1 Then
                        FClassOutput = m_inputFeatureClass
                        FClassOutputPath = FClassOutput.GetAsText()
                        If FClassOutputPath.Contains("&Indexing") Then
                            FClassOutputPath = PathNormalizer.RemoveIndexingCharacters(FClassOutputPath)

                        End If

                        ' The helper classifies the output path's workspace kind. An empty result
                        ' means nothing is derived for the output, and this pass ends without a
                        ' message.
                        geodatabaseName = FieldHelper.ExtractString(FClassOutputPath)
                        If Not geodatabaseName = String.Empty Then
                            parValue = paramvalues.Element(0)
                            newGPValue = m_gpUtilities.UnpackGPValue(parValue)
                            ' The output schema is copied from the input (index 0), not from the
                            ' output value. If the input cannot be decoded as a table, validation
                            ' stops here and the output gets no schema.
                            Dim outputFilenameT As IDETable = m_gpUtilities.DecodeDETable(newGPValue)
                            If outputFilenameT Is Nothing Then Exit For
                            GPFClassOutput = CType(outputFilenameT, IDEFeatureClass)

                            inFieldsEdit = CType(outputFilenameT.Fields, IFieldsEdit)
                            Dim inFieldsClone As IClone = inFieldsEdit
                            ' The field collection is cloned so that the helpers and AddField
                            ' below never change the input's own fields.
                            Dim outFieldsEdit1 As IFieldsEdit = inFieldsClone.Clone
                            outFields = Nothing
                            ' For example, a path classified as "Personal Geodatabase" takes the
                            ' PGDB field conversion; "Personal Files" or "Folder" takes the ArcGIS
                            ' conversion; any other kind is reported as a reserved-character
                            ' error.
                            If geodatabaseName = "Personal Geodatabase" Then
                                outFields = FieldHelper.OutputFeatureClassPGDBFields(CType(outFieldsEdit1, IFields), Nothing)
                            ElseIf geodatabaseName = "Personal Files" Or _
                                   geodatabaseName = "Folder" Then
                                Dim bUseWrtText As Boolean = True
                                ' An error is raised only when the helper returns True and leaves
                                ' the flag False; the flag starts True, so other outcomes fall
                                ' through to the conversion.
                                If FieldHelper.DoesNotUseWorkTextString(FClassOutputPath, bUseWrtText) Then
                                    If Not bUseWrtText Then
                                        ' Error code 2 replaces the framework's message for this
                                        ' parameter, and Exit For skips the schema update.
                                        gpMessages.ReplaceError(intCount, 2, param.DisplayName & _
                                                                " has portions of its contents above the maximum number of PGDB characters allowed ")
                                        Exit For
                                    End If
                                End If
                                outFields = FieldHelper.ArcGISFeatureClassFields(CType(outFieldsEdit1, IFields))
                            Else
                                gpMessages.ReplaceError(intCount, 2, param.DisplayName & _
                                                        " uses reserved characters (<, >, :, |, /, \, etc.); name must be changed")
                                Exit For
                            End If

                            ' If a conversion helper returns Nothing, the unconverted clone is
                            ' kept as the output schema.
                            If Not outFields Is Nothing Then
                                outFieldsEdit1 = CType(outFields, IFieldsEdit)
                            End If

                            ' Guarantees one integer field with the resource-defined name. When
                            ' the converted fields already contain it, no duplicate is added.
                            fieldIndex = outFieldsEdit1.FindField(ResourceLoader.GetString(64580))
                            If fieldIndex = -1 Then
                                field = New FieldClass
                                field.Name = ResourceLoader.GetString(64580)
                                field.Type = esriFieldType.esriFieldTypeInteger
                                outFieldsEdit1.AddField(field)
                            End If

                            ' The output value is cloned rather than edited in place; it then gets
                            ' the input's shape type and the prepared fields.
                            Dim valueClone As IClone = m_inputFeatureClass
                            Dim newDeGPFClass As IGPValue = valueClone.Clone
                            deFClassOutput = CType(newDeGPFClass, IDEFeatureClass)

                            deFClassOutput.ShapeType = GPFClassOutput.ShapeType
                            Dim newDeITable As IDETable = CType(deFClassOutput, IDETable)
                            newDeITable.Fields = outFieldsEdit1

                            newDeGPFClass = CType(newDeITable, IGPValue)
                            ' Packing the changed value back into the parameter is what lets the
                            ' tool dialog and later tools see the derived schema.
                            m_gpUtilities.PackGPValue(newDeGPFClass, param0)


                        End If

                    End If
                End If
            Next
            Validate = gpMessages

        Catch
            ' The VB error description is appended directly to the fixed text, followed by a
            ' resource string.
            gpMessages.AddError(2, "Fatal Error on Validate function in FixBrokenFeaturesGPFunction" & Err.Description & ResourceLoader.GetString(153523))
            Validate = gpMessages
        End Try
    End Function

    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim resultFClass As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try

            Dim m_paramvarray As IArray = paramvalues
            Dim param As IGPParameter
            Dim value As IGPValue
            param = m_paramvarray.Element(0)


            ' A parameter may hold a variable rather than a value, so it is unpacked before
            ' decoding.
            m_inputFeatureClass = param.Value
            If TypeOf m_inputFeatureClass Is IGPVariable Then
                m_inputFeatureClass = m_gpUtilities.UnpackGPValue(m_inputFeatureClass)
            End If
            Dim queryFilter As IQueryFilter = Nothing
            ' Fills resultFClass with the input's feature class; the query filter is also returned
            ' by reference.
            m_gpUtilities.DecodeFeatureLayer(m_inputFeatureClass, resultFClass, queryFilter)

            param = m_paramvarray.Element(1)
            m_inputFeatureClass = param.Value

            If TypeOf m_inputFeatureClass Is IGPVariable Then
                m_inputFeatureClass = m_gpUtilities.UnpackGPValue(m_inputFeatureClass)
            End If

            'Get the object that represents the output feature class layer.
            value = m_inputFeatureClass

            'Get the full path to the output feature class
            Dim outputFeatureClass As String
            outputFeatureClass = value.GetAsText()

            Dim gpSettings As IGeoProcessorSettings

            ' The environment manager is read as processor settings only to get the overwrite
            ' flag.
            gpSettings = envMgr

            'First check if the output featureclass already exists
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here; it is deleted after both gates below, so
            ' a failed gate leaves it untouched.
            If CBool(m_gpUtilities.Exists(m_inputFeatureClass)) Then
                If gpSettings.OverwriteOutput Then
                    pOutVal = m_inputFeatureClass
                Else
                    message.AddError(2, outputFeatureClass & " exists but overwrite flag is not set")
                    Exit Sub
                End If
            End If
            ' The weighted sum of three LookupTables entries must equal 10; otherwise the tool
            ' shows an alert and stops without adding any geoprocessing message.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then

                Dim Alert As Boolean = NativeMethods.UserAlertMessage("Extension is not enabled.")
                Exit Sub
            End If

            ' A second gate on the version reported by KeyTable, with the same alert and early
            ' exit.
            If Not KeyTable.CheckVersion(KeyTable.GetVersion()) Then

                Dim trialAlert As Boolean = NativeMethods.UserAlertMessage("Extension is not enabled.")
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFeatureClass & " will be overwritten")
                m_gpUtilities.Delete(pOutVal)
            End If


            Dim Title As String = "No Geoprocessing Extension - No Read/Write"
            Dim descriptionF As String
            descriptionF = DisplayName
            Dim ErrorMessageTitle As String = "Fix Broken Features "
            Dim dSuppressInitialMsg As Boolean = True
            ' From this point the dialog is open, and every exit path closes it with the
            ' "FromLORBEVANRoutine" message, including the Catch branch through bProgressOpen.
            DialogHelper.ShowUserMessages(ErrorMessageTitle, descriptionF, dSuppressInitialMsg)
            bProgressOpen = True
            ' Opening uses the decoded input class, the output path text and a fixed description
            ' label.
            Dim srcFClass As IFeatureClass = FeatureClassBuilder2.OpenFeatureClass(resultFClass, outputFeatureClass, "FixBrokenFeatures Feature Class")
            If srcFClass Is Nothing Then
                ' On failure, both a geoprocessing error and a dialog message are issued before
                ' the dialog is closed.
                message.AddError(2, "Could not open output feaureclass " & descriptionF & Title)
                Dim dShowCode As Boolean = DialogHelper.ShowUserMessages("ET_OpenObject", descriptionF, True)
                dShowCode = DialogHelper.ShowUserMessages("FromLORBEVANRoutine", "", False)
                Exit Sub
            End If


            ' On success, the initial command is hidden and then the dialog is closed in the same
            ' order as in the failure branch.
            Dim dShowCodeTemp As Boolean = DialogHelper.ShowUserMessages("ET_HideInitialCommand", descriptionF, True)
            dShowCodeTemp = DialogHelper.ShowUserMessages("FromLORBEVANRoutine", "", False)

        Catch
            message.AddError(2, "Fatal Error in Fix Broken Features : " & Err.Description)
            ' The dialog is closed only if it was opened before the exception, so failures during
            ' parameter decoding or the gates do not send a close message.
            If bProgressOpen Then DialogHelper.ShowUserMessages("FromLORBEVANRoutine", "", False)
            Exit Sub
        End Try

    End Sub


End Class
End Namespace
