' Provides a geoprocessing tool that turns a polyline feature layer into a multipoint feature
' class. The parameter list defines the input lines at index 0 and the output at index 1, and both
' Validate and Execute read values by those positions. Validate derives the output schema from a
' copy of the input fields, adds a LONGID integer field and marks the output as multipoint, so the
' framework can describe the output before the tool runs. Execute resolves both values, handles an
' existing output according to the overwrite setting, checks licensing, and then hands the
' conversion to FeatureClassBuilder2 while reporting status. The field fInputFirstVertex is reused
' by both methods as scratch space for whichever parameter value is being handled.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
Public Class LORBEVANPolylineToMultipoint
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch slot for the unpacked value of the parameter currently being processed; each loop
    ''' pass in Validate and each step in Execute overwrites it, so after a call it holds whichever
    ''' parameter was handled last.
    ''' </summary>
    Private fInputFirstVertex As IGPValue
    ''' <summary>
    ''' Parameter definitions, built from ParameterInfo on the first Validate call and reused
    ''' afterwards; Execute works on a local of the same name instead.
    ''' </summary>
    Private pATBX_GP_Array As IArray
    Private pGPUtilities As New GPUtilities


    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' Returns True only when IsAuthorized reports True; otherwise the getter falls out of
            ' the If and yields the default False. The setter discards the value, so callers
            ' cannot change the answer.
            If NativeMethods.IsAuthorized() = True Then
                Return True
            End If
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Polylines to Multipoint"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.CreateName(115)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1027
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Chr(46) is a period, so the result is the directory path with ".chm" appended
            ' directly to it.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & Chr(46) & "chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_PolylineToMultipoint.XML"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_PolylineToMultipoint"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsExtensionCodeAvailable()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim [paramarray] As IArray
            ' The order of Add calls is the contract: Validate and Execute read element 0 as the
            ' input and element 1 as the output. If building fails, Nothing is returned instead of
            ' a partial array.
            Try
                [paramarray] = New ESRI.ArcGIS.esriSystem.Array
                'Input Feature Layer
                Dim parameter As IGPParameterEdit
                Dim featureClassDomain As IGPFeatureClassDomain
                parameter = New GPParameter()
                featureClassDomain = New GPFeatureClassDomain()
                ' The domain accepts only polyline feature classes, so point or polygon layers are
                ' rejected as input.
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                parameter.DataType = New GPFeatureLayerType()
                parameter.Domain = featureClassDomain
                parameter.Value = New GPFeatureLayer()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Input Lines"
                parameter.Name = "Input_Lines"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(parameter)

                'Output multipoint feature class
                parameter = New GPParameter()
                ' The output is declared without a geometry domain; its multipoint shape type is
                ' set later in Validate.
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = "Output Multipoint Features"
                parameter.Enabled = True
                parameter.Name = "out_Multipoint_Features"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(parameter)

                Return [paramarray]
            Catch
                Return Nothing
            End Try
        End Get

    End Property

    Private Function IGPFunction_Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim type As Integer
        Dim messages As IGPMessages = New GPMessagesClass
        Dim gpParam As IGPParameter
        Dim paramvalue As IGPParameter
        Dim outFeatureClass As IDETable
        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldEdit As IFieldEdit
        Dim pFieldsEdit2 As IFieldsEdit
        Dim pClone As IClone
        Dim i As Long
        Dim pFeatureClass As IDEFeatureClass
        Try
            NativeMethods.SetManagerVigilant()

            ' Definitions are built once and cached, since InternalValidate needs them on every
            ' call.
            If pATBX_GP_Array Is Nothing Then
                pATBX_GP_Array = IGPFunction_ParameterInfo
            End If
            ' Use InternalValidate to let Geoprocessing run through each parameters ToolValidate and UpdateValues in addition to any
            ' specific behavior coded within this purpose built Validate method.
            messages = pGPUtilities.InternalValidate(pATBX_GP_Array, paramvalues, updateValues, True, envMgr)

            ' Walks definitions and runtime values side by side by index, so paramvalues must hold
            ' at least as many elements as the two definitions.
            For type = 0 To pATBX_GP_Array.Count - 1
                gpParam = pATBX_GP_Array.Element(type)
                paramvalue = paramvalues.Element(type)
                fInputFirstVertex = pGPUtilities.UnpackGPValue(paramvalue)

                Dim message As IGPMessage = messages.GetMessage(type)

                ' Empty values are skipped, so nothing is derived until the user has filled in the
                ' parameter.
                If Not fInputFirstVertex.IsEmpty() Then
                    If type = 0 Then
                        Dim strPath As String
                        If pGPUtilities.Exists(fInputFirstVertex) Then
                            strPath = fInputFirstVertex.GetAsText()
                            If strPath.Contains("\") Then
                                strPath = PathNormalizer.Normalize(strPath)
                            End If
                        End If

                    ElseIf type = 1 Then
                        Dim sOutputLineRoute As String = fInputFirstVertex.GetAsText()
                        If sOutputLineRoute.Contains("\") Then
                            sOutputLineRoute = PathNormalizer.Normalize(sOutputLineRoute)
                        End If

                        Dim sOutputLineRouteExt As String = FieldHelper.GetWorkspaceExtension(sOutputLineRoute)
                        ' When no extension comes back, the schema step is skipped and no message
                        ' is added.
                        If sOutputLineRouteExt <> String.Empty Then
                            Dim pParam0 As IGPParameter
                            pParam0 = paramvalues.Element(0)
                            Dim pInputLine As IGPValue = pGPUtilities.UnpackGPValue(pParam0)
                            Dim deTable As IDETable = pGPUtilities.DecodeDETable(pInputLine)
                            ' Without a decodable input there is no schema to copy, so validation
                            ' ends here with the messages gathered so far.
                            If deTable Is Nothing Then Return messages
                            Dim pFeatureClass_Input As IDEFeatureClass = deTable
                            pFieldsEdit = deTable.Fields
                            pClone = pFieldsEdit
                            ' Editing a clone keeps changes to the field list away from the
                            ' input's own schema.
                            pFieldsEdit2 = pClone.Clone()
                            Dim pFields As IFields = Nothing

                            ' The extension picks the field preparation: ".shp" goes through
                            ' SetNameFieldToStringOrLong, ".gdb" and ".gpkg" pass the name check
                            ' and then PrepareFields, and any other extension is reported as an
                            ' invalid name on the output parameter.
                            If sOutputLineRouteExt = ".shp" Then
                                pFields = FieldHelper.SetNameFieldToStringOrLong(pFieldsEdit2, Nothing)
                            ElseIf sOutputLineRouteExt = ".gdb" Or sOutputLineRouteExt = ".gpkg" Then
                                Dim bTypeLongStringValue As Boolean = True
                                ' An error is raised only when CheckName returns True and
                                ' bTypeLongStringValue is False afterwards; if CheckName returns
                                ' False, preparation simply continues.
                                If FieldHelper.CheckName(sOutputLineRoute, bTypeLongStringValue) Then
                                    If bTypeLongStringValue = False Then
                                        messages.ReplaceError(type, 2, gpParam.DisplayName & ": Feature Class name is invalid.")
                                        Return messages
                                    End If
                                End If
                                pFields = FieldHelper.PrepareFields(pFieldsEdit2)
                            Else
                                messages.ReplaceError(type, 2, gpParam.DisplayName & ": Feature Class name not valid.")
                                Return messages
                            End If

                            ' A Nothing result leaves the unmodified clone in place.
                            If Not pFields Is Nothing Then
                                pFieldsEdit2 = pFields
                            End If

                            Dim FC_Name As String = "LONGID"
                            ' FindField returns -1 when the name is absent: an input already
                            ' holding LONGID at, say, index 3 gives i = 3 and keeps that field,
                            ' otherwise a new Integer LONGID field is appended.
                            i = pFieldsEdit2.FindField(FC_Name)
                            If i = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = FC_Name
                                pFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit2.AddField(pFieldEdit)
                            End If

                            ' The output value is cloned before being changed, its shape type
                            ' forced to multipoint and the prepared fields assigned, and the
                            ' result is packed back into the runtime parameter so the framework
                            ' sees the derived schema.
                            pClone = fInputFirstVertex
                            Dim pOutGPValue As IGPValue = pClone.Clone()
                            pFeatureClass = pOutGPValue
                            pFeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint
                            outFeatureClass = pFeatureClass
                            outFeatureClass.Fields = pFieldsEdit2
                            pOutGPValue = outFeatureClass

                            pGPUtilities.PackGPValue(pOutGPValue, paramvalue)

                        End If
                    End If
                End If
            Next
            Return messages

        Catch
            ' Any failure above becomes a single error carrying Err.Description, returned together
            ' with messages gathered before it.
            messages.AddError(2, ("An error occured : ") & Err.Description & ".")
            Return messages
        End Try
    End Function

    Private Sub IGPFunction_Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager, message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFeatureClass As IFeatureClass = Nothing
        Dim bStatusShown As Boolean = False
        Try
            ' A local array holds the runtime parameter values; the cached definitions stay.
            Dim pATBX_GP_Array As IArray = paramvalues

            Dim parameter As IGPParameter = pATBX_GP_Array.Element(0)
            fInputFirstVertex = parameter.Value
            ' A value supplied through a variable is unpacked first so the actual layer is
            ' decoded.
            If TypeOf fInputFirstVertex Is IGPVariable Then
                fInputFirstVertex = pGPUtilities.UnpackGPValue(fInputFirstVertex)
            End If

            ' pInputFeatureClass is passed here and later used as the conversion input with no
            ' other assignment in between.
            pGPUtilities.DecodeFeatureLayer(fInputFirstVertex, pInputFeatureClass, Nothing)
            parameter = pATBX_GP_Array.Element(1)
            fInputFirstVertex = parameter.Value
            If TypeOf fInputFirstVertex Is IGPVariable Then
                fInputFirstVertex = pGPUtilities.UnpackGPValue(fInputFirstVertex)
            End If

            Dim outMultipointFeatures As String = fInputFirstVertex.GetAsText()
            Dim gpSettings As IGeoProcessorSettings = envMgr

            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting, once the checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            ' Example: an existing output with OverwriteOutput False ends the run with an error
            ' and nothing deleted; with True the value is only remembered here, and deletion waits
            ' until both licence checks below pass.
            If (pGPUtilities.Exists(fInputFirstVertex)) Then
                Dim bOverwrite As Boolean = gpSettings.OverwriteOutput
                If (bOverwrite) Then
                    pOutVal = fInputFirstVertex
                Else
                    message.AddError(2, outMultipointFeatures & ": already exists.")
                    Exit Sub
                End If
            End If

            ' When the weighted sum of these three table entries is not 10, the licence message is
            ' shown and the run ends before any output is touched.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If Not KeyTable.IsLicenceValid(KeyTable.GetLicenceType()) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only at this point, after the checks, so a failed check leaves the
            ' existing output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outMultipointFeatures & ": has been overwritten.")
                pGPUtilities.Delete(pOutVal)
            End If

            Dim sMessageEnd As String = ResourceLoader.GetString(155425)
            Dim sToolName As String = IGPFunction_DisplayName
            DialogHelper.UpdateStatus(ResourceLoader.GetString(155480), sToolName, True)
            ' Records that a status was raised so the Catch resets it only in that case.
            bStatusShown = True

            ' Conversion is delegated entirely; a Nothing result is the only failure signal
            ' checked, and it yields an error plus the same final status reset as the success
            ' path.
            Dim pOutputFeatureClass As IFeatureClass = FeatureClassBuilder2.ConvertPolylineToMultipoint(pInputFeatureClass, outMultipointFeatures, ResourceLoader.GetString(54199), "")
            If pOutputFeatureClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & sToolName & sMessageEnd)
                DialogHelper.UpdateStatus(ResourceLoader.GetString(54021), sToolName, True)
                DialogHelper.UpdateStatus(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            DialogHelper.UpdateStatus(ResourceLoader.GetString(54127), sToolName, True)
            DialogHelper.UpdateStatus(ResourceLoader.GetString(54036), "", False)

        Catch
            ' Errors from decoding, deleting or converting end up here; the status is reset only
            ' if it was raised earlier.
            message.AddError(2, "Error in execute: " & Err.Description)
            If bStatusShown Then DialogHelper.UpdateStatus(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
