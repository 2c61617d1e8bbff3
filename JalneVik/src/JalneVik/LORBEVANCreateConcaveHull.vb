' Implements a geoprocessing tool that takes an input feature layer, an output feature class path
' and a double, and passes them to AppPaths.CreateConcaveHull, whose output schema is described as
' polygons. ParameterInfo defines the three parameters in a fixed order, and Validate and Execute
' both read them by the indices 0, 1 and 2. Validate caches those definitions, runs the standard
' internal validation, adds tool-specific checks and writes a derived output schema back into the
' output value. Execute decodes the values, applies the overwrite setting, runs two gate checks
' and only then deletes any existing output and wraps the creation call in
' DialogHelper.HandleTempLayer calls.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App


Namespace JalneVik
''' <summary>
''' Exposes the tool through IGPFunction, and through IGPToolBackground so the host can ask whether
''' it may run in background.
''' </summary>
Public Class LORBEVANCreateConcaveHull
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch slot for the unpacked value currently being examined; Validate and Execute both
    ''' overwrite it, so it carries no state between calls.
    ''' </summary>
    Private gpArgsOut As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call and reused by later ones; Execute
    ''' uses its own local array of the same name instead.
    ''' </summary>
    Private gpArgsArray As IArray
    Private gpUtilities As IGPUtilities = New GPUtilitiesClass

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The answer comes from NativeMethods on every read, and the setter ignores any value
            ' assigned, so the host cannot change it.
            CanRunInBackground = NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGpFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGpFunction_DisplayName = ResourceLoader.GetString(41373)
        End Get
    End Property

    Private ReadOnly Property IGpFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            IGpFunction_FullName = NameFactory.CreateFunctionName(108)
        End Get
    End Property

    Private ReadOnly Property IGpFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGpFunction_HelpContext = 1021
        End Get
    End Property

    Private ReadOnly Property IGpFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            IGpFunction_HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGpFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGpFunction_MetadataFile = ResourceLoader.GetString(155826)
        End Get
    End Property

    Private ReadOnly Property IGpFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGpFunction_Name = ResourceLoader.GetString(6051)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
            ' Returning Nothing leaves the host to use its default dialog for this tool.
            IGPFunction_DialogCLSID = pUID
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The tool reports itself as licensed exactly when KeyTable.CheckExtensions returns True.
        Return KeyTable.CheckExtensions()
    End Function

    Private ReadOnly Property IGpFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            ' Builds a new array on each read; if any step throws, Nothing is returned instead of
            ' a partial parameter list.
            Try
                Dim gpParams As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                'in_features
                Dim domFC As IGPFeatureClassDomain
                Dim gpParam As IGPParameterEdit = New GPParameterClass
                domFC = New GPFeatureClassDomainClass
                'no support for Annotation, DimensionFeatureClass
                domFC.AddType(esriGeometryType.esriGeometryPoint)
                domFC.AddType(esriGeometryType.esriGeometryPolyline)
                domFC.AddType(esriGeometryType.esriGeometryPolygon)
                domFC.AddType(esriGeometryType.esriGeometryMultipoint)

                gpParam.DataType = New GPFeatureLayerTypeClass
                gpParam.Domain = domFC
                gpParam.Value = New GPFeatureLayerClass
                gpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                gpParam.DisplayName = ResourceLoader.GetString(153949)

                gpParam.Name = ResourceLoader.GetString(153976)
                gpParam.Enabled = True
                gpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Index 0 in the array, which Validate and Execute rely on when they read the
                ' input layer.
                gpParams.Add(gpParam)

                'out_feature_class
                gpParam = New GPParameterClass

                gpParam.DataType = New DEFeatureClassTypeClass
                gpParam.Value = New DEFeatureClassClass
                gpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                gpParam.DisplayName = ResourceLoader.GetString(154003)
                gpParam.Enabled = True
                gpParam.Name = ResourceLoader.GetString(154044)
                gpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Index 1, the output feature class, whose value Validate later replaces with a
                ' derived schema.
                gpParams.Add(gpParam)


                'concavity
                gpParam = New GPParameterClass
                gpParam.DataType = New GPDoubleTypeClass
                gpParam.Value = New GPDoubleClass
                gpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpParam.DisplayName = ResourceLoader.GetString(155879)
                gpParam.Enabled = True
                gpParam.Name = ResourceLoader.GetString(155916)
                gpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 2, the concavity value; Validate rejects negatives and Execute converts it
                ' to a Double.
                gpParams.Add(gpParam)


                Return gpParams
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    'internal validate

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim cnt As Integer = 0
        Dim crnt_message As IGPMessage
        Dim gpMessages As IGPMessages = New GPMessagesClass
        Dim gpParam As IGPParameter
        Dim gpValue As IGPParameter

        Try
            NativeMethods.EnsureLoaded()

            ' Parameter info is built once and cached. Execute reads the values it receives from a
            ' local array, so later validation still walks these definitions.
            If (gpArgsArray Is Nothing) Then gpArgsArray = IGpFunction_ParameterInfo
            ' The returned message array holds one message per parameter at the same index, so the
            ' later ReplaceError calls target the parameter at cnt.
            gpMessages = gpUtilities.InternalValidate(gpArgsArray, paramvalues, updateValues, True, envMgr)

            ' Walks every defined parameter but only acts on non-empty values; any Exit For below
            ' also skips the checks on later indices in that pass.
            For cnt = 0 To gpArgsArray.Count - 1

                gpParam = gpArgsArray.Element(cnt)
                gpValue = paramvalues.Element(cnt)
                gpArgsOut = gpUtilities.UnpackGPValue(gpValue)
                crnt_message = gpMessages.GetMessage(cnt)

                If Not gpArgsOut.IsEmpty Then
                    If cnt = 0 Then
                        ' Input processing runs only when the referenced data exists.
                        If gpUtilities.Exists(gpArgsOut) Then
                            Dim in_fc_text As String = gpArgsOut.GetAsText()
                            If in_fc_text.Contains(ResourceLoader.GetString(53818)) Then in_fc_text = PathNormalizer.Normalize(in_fc_text)
                        End If
                    ElseIf cnt = 1 Then
                        Dim out_fc As String = gpArgsOut.GetAsText
                        If out_fc.Contains(ResourceLoader.GetString(53818)) Then out_fc = PathNormalizer.Normalize(out_fc)
                        Dim out_fc_name As String = FieldHelper.GetBaseName(out_fc)
                        ' Builds the output schema only when the output path yields a non-empty
                        ' base name.
                        If out_fc_name <> String.Empty Then

                            Dim in_fc_Param As IGPParameter = paramvalues.Element(0)
                            Dim in_fc_val As IGPValue = gpUtilities.UnpackGPValue(in_fc_Param)
                            Dim in_fc_det As IDETable = gpUtilities.DecodeDETable(in_fc_val)
                            ' Without a table description for the input there is no source schema
                            ' to copy, so validation of this and later parameters stops here.
                            If in_fc_det Is Nothing Then Exit For
                            Dim pDEFc As IDEFeatureClass = in_fc_det

                            Dim fieldsEdit As IFieldsEdit = in_fc_det.Fields
                            Dim clone As IClone = fieldsEdit
                            ' Editing a clone keeps the input layer's own field description
                            ' unchanged.
                            Dim pFieldsEdit As IFieldsEdit = clone.Clone
                            Dim nflds As IFields = Nothing
                            Dim srcFields As IFields

                            ' The base name of the output picks one of three schema routes,
                            ' compared against resource strings: one maps the fields, two rebuild
                            ' them, and any other name is reported as an error on the output
                            ' parameter.
                            If out_fc_name = ResourceLoader.GetString(62093) Then
                                srcFields = pFieldsEdit
                                Dim fieldMap As Dictionary(Of String, String) = Nothing
                                nflds = FieldHelper.MapFields(srcFields, fieldMap)
                            ElseIf out_fc_name = ResourceLoader.GetString(66182) Or out_fc_name = ResourceLoader.GetString(62112) Then
                                Dim on_local As Boolean = True
                                ' CheckIsDirectory sets on_local by reference; a directory target
                                ' that is not local is rejected before any fields are built.
                                If FieldHelper.CheckIsDirectory(out_fc, on_local) Then
                                    If on_local = False Then
                                        gpMessages.ReplaceError(cnt, 2, gpParam.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                srcFields = pFieldsEdit
                                nflds = FieldHelper.BuildFields(srcFields)
                            Else
                                gpMessages.ReplaceError(cnt, 2, gpParam.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If

                            ' Falls back to the unmodified field clone when mapping or building
                            ' returned Nothing.
                            If nflds IsNot Nothing Then pFieldsEdit = nflds
                            Dim oid_index As Long = pFieldsEdit.FindField(ResourceLoader.GetString(64580))
                            ' FindField returns -1 when the field is missing, in which case an
                            ' integer field with that name is appended so the output always
                            ' carries it.
                            If oid_index = -1 Then
                                Dim nfield As IFieldEdit = New FieldClass
                                nfield.Name = ResourceLoader.GetString(64580)
                                nfield.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(nfield)
                            End If
                            clone = gpArgsOut
                            ' The output value is cloned so the schema changes are made on a copy
                            ' before being packed back.
                            Dim pOutGPValue As IGPValue = clone.Clone
                            Dim pOutDEFc As IDEFeatureClass = pOutGPValue
                            ' The output is always described as polygon geometry, whatever the input
                            ' geometry type.
                            pOutDEFc.ShapeType = esriGeometryType.esriGeometryPolygon
                            in_fc_det = pOutDEFc
                            in_fc_det.Fields = pFieldsEdit
                            pOutGPValue = in_fc_det
                            ' Writes the derived schema into the caller's parameter value, so
                            ' later steps see polygon geometry and the prepared fields.
                            gpUtilities.PackGPValue(pOutGPValue, gpValue)

                        End If

                    ElseIf cnt = 2 Then
                        ' Zero passes and only values below zero are flagged; for example "-0.5"
                        ' gives -0.5 and an error, while text that CDbl cannot convert throws and
                        ' lands in the Catch below.
                        If CDbl(gpArgsOut.GetAsText) < 0 Then gpMessages.ReplaceError(cnt, 2, gpParam.DisplayName & ResourceLoader.GetString(153445))
                    End If

                End If

            Next

        Catch ex As Exception
            ' Any exception becomes a general error appended after the per-parameter messages,
            ' which are still returned.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
        End Try
        Return gpMessages
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim level As Double
        Dim outlayer As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try

            ' Reads the values passed in, not the cached definitions, so Execute does not depend
            ' on Validate having run first in this instance.
            Dim gpArgsArray As IArray = paramvalues
            Dim gpParam As IGPParameter = gpArgsArray.Element(0)
            gpArgsOut = gpParam.Value
            If TypeOf gpArgsOut Is IGPVariable Then gpArgsOut = gpUtilities.UnpackGPValue(gpArgsOut)
            Dim queryFilt As IQueryFilter = Nothing
            ' Fills outlayer and queryFilt by reference; only outlayer is passed on to the hull
            ' creation.
            gpUtilities.DecodeFeatureLayer(gpArgsOut, outlayer, queryFilt)


            'out_feature_class
            gpParam = gpArgsArray.Element(1)
            gpArgsOut = gpParam.Value
            If TypeOf gpArgsOut Is IGPVariable Then gpArgsOut = gpUtilities.UnpackGPValue(gpArgsOut)
            Dim OutputFC_String As String = gpArgsOut.GetAsText
            Dim pEnv As IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is deleted only when overwriting is enabled; otherwise the tool
            ' stops with an error before anything is changed.
            If gpUtilities.Exists(gpArgsOut) Then
                If pEnv.OverwriteOutput = True Then


                    ' Deletion is deferred until after the gate checks below, so a run that stops
                    ' at a gate leaves the existing output in place.
                    pOutVal = gpArgsOut
                Else
                    message.AddError(2, OutputFC_String & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'concavity
            gpParam = gpArgsArray.Element(2)
            gpArgsOut = gpParam.Value
            If TypeOf gpArgsOut Is IGPVariable Then gpArgsOut = gpUtilities.UnpackGPValue(gpArgsOut)

            level = CDbl(gpArgsOut.GetAsText)

            ' When the sum built from the LookupTables offsets differs from 10, a message is shown
            ' and the run ends without adding a geoprocessing error.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Dim shown As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' A key that fails validation ends the run the same way, with a shown message and no
            ' error in the messages.
            If Not KeyTable.ValidateKey(KeyTable.GetKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(OutputFC_String & ResourceLoader.GetString(153542))
                gpUtilities.Delete(pOutVal)
            End If

            Dim Out_Put_name As String = String.Empty
            Dim toolname As String = IGpFunction_DisplayName
            Dim emptyll As String = ResourceLoader.GetString(54010)
            Dim setpollen As Boolean = True
            DialogHelper.HandleTempLayer(emptyll, toolname, setpollen)
            ' Marks that the first HandleTempLayer call has run, so the exception handler only
            ' makes the closing call after this point.
            bProgressOpen = True
            Dim out_fc As IFeatureClass = _
            AppPaths.CreateConcaveHull(outlayer, OutputFC_String, level, Out_Put_name)

            Dim lname As String
            Dim done As Boolean
            ' A Nothing result is treated as failure: an error is added, then two HandleTempLayer
            ' calls run, the last using resource 54036 with an empty name and False, as on the
            ' success path.
            If out_fc Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & toolname & Out_Put_name)
                emptyll = ResourceLoader.GetString(54021)
                setpollen = True
                done = DialogHelper.HandleTempLayer(emptyll, toolname, setpollen)
                emptyll = ResourceLoader.GetString(54036)
                lname = ""
                setpollen = False
                DialogHelper.HandleTempLayer(emptyll, lname, setpollen)
                Exit Sub
            End If
            lname = ResourceLoader.GetString(54127)
            setpollen = True
            ' On success the same pairing runs, first with True for the tool name, then the
            ' resource 54036 call with an empty name and False.
            done = DialogHelper.HandleTempLayer(lname, toolname, setpollen)
            lname = ResourceLoader.GetString(54036)
            emptyll = ""
            setpollen = False
            done = DialogHelper.HandleTempLayer(lname, emptyll, setpollen)

        Catch ex As Exception
            message.AddError(2, ResourceLoader.GetString(155953) & Err.Description)
            ' Repeats the closing HandleTempLayer call only if the opening one was reached, so an
            ' exception during decoding or the checks skips it.
            If bProgressOpen Then DialogHelper.HandleTempLayer(ResourceLoader.GetString(54036), "", False)

        End Try
    End Sub

End Class
End Namespace
