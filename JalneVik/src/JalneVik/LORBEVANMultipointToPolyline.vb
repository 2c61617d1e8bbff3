' Defines a geoprocessing tool that turns the features of a multipoint feature layer into a new
' polyline feature class. ParameterInfo declares two required parameters: the multipoint input at
' index 0 and the polyline output at index 1. Validate and Execute both depend on that index
' order. Validate runs the standard internal validation, then builds the output schema from a
' clone of the input fields, switches the shape type to polyline, and packs the result back into
' the output parameter. Execute decodes both parameters and runs the license checks. It deletes an
' existing output only when overwrite is set and those checks pass, then hands the work to
' FeatureClassBuilder2.MultipointToPolyline, logging start and end events through DialogHelper.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' The instance keeps the parameter definitions between Validate calls, so the same schema is
''' reused each time the host validates.
''' </summary>
Public Class LORBEVANMultipointToPolyline
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute both overwrite it, so
    ''' it carries nothing meaningful from one call to the next.
    ''' </summary>
    Private gpInput As IGPValue
    ''' <summary>
    ''' Filled by the first Validate call from ParameterInfo and reused afterwards; Execute shadows
    ''' it with a local of the same name.
    ''' </summary>
    Private gpParams As IArray
    Private gpUtils As GPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' The setter discards the value, so the answer always comes from
    ''' NativeMethods.IsBackgroundAllowed at the time of reading.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            CanRunInBackground = NativeMethods.IsBackgroundAllowed()
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = "Multipoint to Polyline"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            IGPFunction_FullName = CType(NameFactory.CreateName(116), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1023
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved in the running application's directory, so it must be
            ' installed there for help links to work.
            IGPFunction_HelpFile = My.Application.Info.DirectoryPath & "\ET_GeoWizards.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ResourceLoader.GetString(161332)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = "Multipoint_To_Polyline"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the host to build its default parameter dialog.
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' KeyTable decides availability; a False result makes the host treat the tool as
        ' unlicensed.
        IGPFunction_IsLicensed = KeyTable.IsToolLicensed()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the definitions makes the property return Nothing
            ' instead of propagating.
            Try
                Dim params As IArray = New ArrayClass
                ' First parameter is a multipoint feature layer
                Dim param As IGPParameterEdit = New GPParameterClass
                With param
                    Dim featClassDom As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                    ' The domain restricts the input to multipoint layers, so InternalValidate
                    ' rejects layers of any other shape type.
                    featClassDom.AddType(esriGeometryType.esriGeometryMultipoint)
                    .DataType = New GPFeatureLayerTypeClass
                    .Domain = CType(featClassDom, IGPDomain)
                    .Value = New GPFeatureLayerClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input Multipoint Feature Class"
                    .Name = "Multipoint_Features"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                ' Adding the input first puts it at index 0, which Validate and Execute read as
                ' the multipoint source.
                params.Add(param)

                ' Output Feature Class
                param = New GPParameterClass

                With param
                    ' The output is a data-element feature class whose fields and shape type
                    ' Validate fills in once an output name is given.
                    .DataType = New DEFeatureClassTypeClass
                    .Value = New DEFeatureClassClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output Polyline Feature Class"
                    .Enabled = True
                    .Name = "Polyline_Features"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                params.Add(param)

                IGPFunction_ParameterInfo = params
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(paramvalues As ESRI.ArcGIS.esriSystem.IArray, updateValues As Boolean, envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessagesClass
        Try
            ' CheckLicensing runs before anything else; if it throws, the Catch below turns that
            ' into a single error message.
            NativeMethods.CheckLicensing()
            Dim strOutputGDB As String
            ' The parameter definitions are built once and cached, so InternalValidate and the
            ' loop below compare against the same schema; Execute reads the runtime values from
            ' a local array.
            If gpParams Is Nothing Then gpParams = IGPFunction_ParameterInfo
            ' Use standard Esri validation routine first
            pMessages = gpUtils.InternalValidate(gpParams, paramvalues, updateValues, True, envMgr)

            ' Definitions and supplied values are walked in step by index, so paramvalues must
            ' hold at least as many elements as gpParams.
            For i As Integer = 0 To gpParams.Count - 1
                Dim esriParam As IGPParameter = DirectCast(gpParams.Element(i), IGPParameter)
                Dim gpParam As IGPParameter = DirectCast(paramvalues.Element(i), IGPParameter)
                gpInput = gpUtils.UnpackGPValue(gpParam)
                ' Index i of pMessages is the message InternalValidate produced for this
                ' parameter, which ReplaceError overwrites below.
                Dim gpMssg As IGPMessage = pMessages.GetMessage(i)
                ' Empty values are skipped here; reporting a missing required parameter is left to
                ' InternalValidate.
                If Not gpInput.IsEmpty Then

                    ' For the input, only its text is read, trimmed to a name when it contains
                    ' resource string 53818; nothing further is checked.
                    If (i = 0) Then
                        If gpUtils.Exists(gpInput) Then
                            strOutputGDB = gpInput.GetAsText()
                            If (strOutputGDB.Contains(ResourceLoader.GetString(53818))) Then strOutputGDB = PathNormalizer.ExtractName(strOutputGDB)
                        End If

                    ElseIf (i = 1) Then
                        Dim strOutput As String = gpInput.GetAsText()
                        If strOutput.Contains(ResourceLoader.GetString(53818)) Then strOutput = PathNormalizer.ExtractName(strOutput)
                        ' The extension chooses which field cleanup applies, and an output with no
                        ' extension gets no derived schema.
                        Dim pExtension As String = FieldHelper.GetExtension(strOutput)
                        If pExtension <> String.Empty Then
                            Dim inputParams As IGPParameter = DirectCast(paramvalues.Element(0), IGPParameter)
                            Dim pdevalue As IGPValue = gpUtils.UnpackGPValue(inputParams)
                            Dim tmpTable As IDETable = gpUtils.DecodeDETable(pdevalue)
                            ' If the input cannot be decoded as a table, the loop ends and the
                            ' remaining parameters are not examined.
                            If tmpTable Is Nothing Then Exit For
                            Dim pdeTable As IDEFeatureClass = DirectCast(tmpTable, IDEFeatureClass)
                            Dim arrOutField As IFieldsEdit = DirectCast(tmpTable.Fields, IFieldsEdit)
                            ' Cloning the input fields lets fields be deleted and added without
                            ' altering the input's own schema.
                            Dim pClone As IClone = DirectCast(arrOutField, IClone)
                            Dim cpOutFields As IFieldsEdit = DirectCast(pClone.Clone, IFieldsEdit)
                            Dim pFields As IFields = Nothing

                            ' Three cases: extension 62093 uses DeleteFieldsMapped; 66182 or 62112
                            ' validates the name and then uses DeleteFields; any other extension
                            ' marks the output invalid and stops the loop.
                            If pExtension = ResourceLoader.GetString(62093) Then

                                pFields = FieldHelper.DeleteFieldsMapped(DirectCast(cpOutFields, IFields), Nothing)

                            ElseIf pExtension = ResourceLoader.GetString(66182) Or pExtension = ResourceLoader.GetString(62112) Then

                                Dim blnValid As Boolean = True
                                ' The name is rejected only when ValidateOutputName returns True
                                ' and also sets blnValid to False.
                                If FieldHelper.ValidateOutputName(strOutput, blnValid) Then
                                    If Not blnValid Then
                                        pMessages.ReplaceError(i, 2, esriParam.DisplayName + ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pFields = FieldHelper.DeleteFields(DirectCast(cpOutFields, IFields))
                            Else

                                pMessages.ReplaceError(i, 2, esriParam.DisplayName + " is not valid.")
                                Exit For

                            End If

                            Dim fieldIndx As Long
                            ' When the cleanup yields Nothing, the untouched clone of the input
                            ' fields is kept.
                            If pFields IsNot Nothing Then
                                cpOutFields = DirectCast(pFields, IFieldsEdit)
                            End If
                            ' The field named by resource 64580 is added as an integer only when
                            ' absent, so validating repeatedly does not add it twice.
                            fieldIndx = cpOutFields.FindField(ResourceLoader.GetString(64580))
                            If fieldIndx = -1 Then
                                Dim pInField As IFieldEdit = New FieldClass()
                                pInField.Name = ResourceLoader.GetString(64580)
                                pInField.Type = esriFieldType.esriFieldTypeInteger
                                cpOutFields.AddField(pInField)
                            End If
                            ' The output value is cloned, set to polyline, given the new fields
                            ' and packed back into the output parameter, so the host shows the
                            ' derived schema.
                            pClone = DirectCast(gpInput, IClone)
                            Dim pOutNFCgpValue As IGPValue = DirectCast(pClone.Clone, IGPValue)
                            Dim pOutputDefeature As IDEFeatureClass = DirectCast(pOutNFCgpValue, IDEFeatureClass)
                            pOutputDefeature.ShapeType = esriGeometryType.esriGeometryPolyline
                            tmpTable = DirectCast(pOutputDefeature, IDETable)

                            tmpTable.Fields = cpOutFields
                            pOutNFCgpValue = DirectCast(tmpTable, IGPValue)
                            gpUtils.PackGPValue(pOutNFCgpValue, gpParam)
                        End If
                    End If

                End If
            Next
            IGPFunction_Validate = pMessages

        Catch
            ' Any exception, including one from CheckLicensing, adds one error, and the messages
            ' gathered so far are still returned.
            pMessages.AddError(2, "An error occured: " + Err.Description + ".")
            IGPFunction_Validate = pMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(paramvalues As ESRI.ArcGIS.esriSystem.IArray, trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inMultiFC As IFeatureClass = Nothing
        ' Becomes True once the start event is logged, telling the Catch whether a closing event
        ' is owed.
        Dim bProgressOpen As Boolean = False
        Try
            ' Execute reads the runtime values from a local array; the definitions cached during
            ' validation stay.
            Dim gpParams As IArray = paramvalues
            Dim outPolylineFC As IFeatureClass
            Dim gpInputParams As IGPParameter = DirectCast(gpParams.Element(0), IGPParameter)
            gpInput = gpInputParams.Value
            ' A value arriving as a variable is unpacked first, so DecodeFeatureLayer receives the
            ' layer value itself.
            If TypeOf gpInput Is IGPVariable Then gpInput = gpUtils.UnpackGPValue(gpInput)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' inMultiFC is set by this call and passed to the builder below.
            gpUtils.DecodeFeatureLayer(gpInput, inMultiFC, pQueryFilter)

            gpInputParams = DirectCast(gpParams.Element(1), IGPParameter)
            gpInput = gpInputParams.Value
            If TypeOf gpInput Is IGPVariable Then gpInput = gpUtils.UnpackGPValue(gpInput)
            Dim pOutput As String = gpInput.GetAsText()
            Dim pEnv As IGeoProcessorSettings = DirectCast(envMgr, IGeoProcessorSettings)
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here; deletion waits until both license checks
            ' pass, so a failed check never removes data.
            If gpUtils.Exists(gpInput) Then
                If (pEnv.OverwriteOutput) Then
                    pOutVal = gpInput
                Else
                    ' Without overwrite, an existing output ends the run with an error before any
                    ' license check or logging.
                    message.AddError(2, pOutput + "exists already and overwrite output is not set.")
                    Exit Sub
                End If
            End If
            ' Failing either of the two license checks shows the message for resource 148 and
            ' returns without adding an error or touching the output.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) = 10 Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If Not KeyTable.IsLicensedFor(KeyTable.GetLicenseLevel()) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only after the licensing checks and only when overwrite allowed
            ' reuse of the existing output.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pOutput + "exists, deleting it.")
                gpUtils.Delete(pOutVal)
            End If

            Dim toolName As String = "Multipoint_To_Polyline"
            Dim lpszItemName As String = ResourceLoader.GetString(155480)
            Dim param As String = ""
            Dim bInactive As Boolean = True
            ' The start event is logged before the build begins, and the flag set next lets the
            ' Catch close it on an exception.
            Call DialogHelper.LogToolEvent(lpszItemName, toolName, bInactive)
            bProgressOpen = True
            Dim strSuffix As String = "."

            ' The builder receives the decoded input class, the output text and the output
            ' parameter's name; a Nothing result counts as failure.
            outPolylineFC = FeatureClassBuilder2.MultipointToPolyline(inMultiFC, pOutput, "Polyline_Features")
            If outPolylineFC Is Nothing Then
                ' On failure, an error is added, then the failure event 54021 and the closing
                ' event 54036 are logged before returning.
                message.AddError(2, "Failed to execute " + toolName + strSuffix)
                lpszItemName = ResourceLoader.GetString(54021)
                bInactive = True
                Call DialogHelper.LogToolEvent(lpszItemName, toolName, bInactive)
                lpszItemName = ResourceLoader.GetString(54036)
                param = ""
                bInactive = False
                Call DialogHelper.LogToolEvent(lpszItemName, param, bInactive)
                Exit Sub
            End If

            ' On success, event 54127 is logged, followed by the same closing event 54036 used on
            ' the failure path.
            lpszItemName = ResourceLoader.GetString(54127)
            bInactive = True
            Call DialogHelper.LogToolEvent(lpszItemName, toolName, bInactive)

            lpszItemName = ResourceLoader.GetString(54036)
            param = ""
            bInactive = False
            Call DialogHelper.LogToolEvent(lpszItemName, param, bInactive)

        Catch
            ' An exception here adds an error, and the closing event is logged when the start
            ' event was.
            message.AddError(2, "An error occured: " + Err.Description)
            If bProgressOpen Then Call DialogHelper.LogToolEvent(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
