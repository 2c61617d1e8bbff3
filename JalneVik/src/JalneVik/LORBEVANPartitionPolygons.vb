' Defines a geoprocessing tool that takes a polygon layer and a polyline layer and passes them to
' PolygonGeneralizer.PartitionPolygons to produce a new feature class. ParameterInfo declares
' three required parameters in a fixed order: input polygons, cutter polylines, then output.
' Validate and Execute both read the parameter array by those indexes 0, 1 and 2. Validate runs
' the framework's standard checks, compares the two inputs' spatial references, and rewrites the
' proposed output schema for a geodatabase or shapefile target. Execute decodes the layers,
' resolves overwriting, checks licensing, runs the partition and posts progress through
' DialogHelper.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction so the geoprocessing framework can call it for parameters, validation and
''' execution. It also implements IGPToolBackground to report whether the tool may run in the
''' background.
''' </summary>
Public Class LORBEVANPartitionPolygons
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch holder for the unpacked value of the parameter being examined. Validate and Execute
    ''' overwrite it for each parameter, so its content only matters within one call.
    ''' </summary>
    Private m_GPValue As IGPValue
    ''' <summary>
    ''' Parameter template used by Validate. It is built lazily from ParameterInfo on the first
    ''' validation and reused afterwards; Execute declares its own local of the same name and does
    ''' not touch this field.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One GPUtilities instance is shared by all members for unpacking, decoding, existence checks
    ''' and deletion.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass

#Region "IGPFunction Members"
    ''' <summary>
    ''' The setter discards its value, so the answer always comes from
    ''' NativeMethods.IsBackgroundProcessingEnabled at the time of the call.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundProcessingEnabled()
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(29786)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.GetToolName(80), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1092
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(184189)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(4807)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return (Nothing)
    End Function

    ''' <summary>
    ''' Licensing is decided entirely by KeyTable.IsExtensionLicensed.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return (KeyTable.IsExtensionLicensed())
    End Function

    ''' <summary>
    ''' Builds a fresh array on every access. Index 0 is the polygon input, 1 the polyline cutter
    ''' and 2 the output, and the other methods rely on this order. Any exception yields Nothing
    ''' rather than a partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim [paramarray] As IArray = New ESRI.ArcGIS.esriSystem.Array

                Dim fcDomain As IGPFeatureClassDomain

                'Create params
                Dim param As IGPParameterEdit = New GPParameterClass()

                ' This domain limits the first parameter to feature layers with polygon geometry.
                fcDomain = New GPFeatureClassDomainClass()
                fcDomain.AddType(esriGeometryType.esriGeometryPolygon)

                param.DataType = New GPFeatureLayerType()
                param.Domain = CType(fcDomain, IGPDomain)
                param.Value = New GPFeatureLayer()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.GetString(153949)
                param.Name = ResourceLoader.GetString(153976)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(CType(param, IGPParameter))

                'cutter FC
                param = New GPParameterClass()

                ' A separate domain restricts the cutter parameter to polyline feature layers.
                fcDomain = New GPFeatureClassDomainClass()
                fcDomain.AddType(esriGeometryType.esriGeometryPolyline)

                param.DataType = New GPFeatureLayerType()
                param.Domain = CType(fcDomain, IGPDomain)
                param.Value = New GPFeatureLayer()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.GetString(184242)
                param.Enabled = True
                param.Name = ResourceLoader.GetString(184273)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramarray].Add(CType(param, IGPParameter))

                'Output
                param = New GPParameterClass()
                ' The output parameter has no domain, so its format is checked later by file type
                ' in Validate.
                param.DataType = New DEFeatureClassType()
                param.Value = New DEFeatureClass()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ResourceLoader.GetString(154003)
                param.Name = ResourceLoader.GetString(154044)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramarray].Add(CType(param, IGPParameter))

                Return ([paramarray])
            Catch
                Return (Nothing)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' InternalValidate's checks run first. The loop then refines results per parameter index,
    ''' replacing the message at that index with a severity 2 error when a check fails. Empty values
    ''' are skipped.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim messages As IGPMessages = New GPMessagesClass
        Dim inFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim inCutterFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Try
            NativeMethods.CheckEngineLicensing()
            ' Once set, the cached template is reused, so ParameterInfo is built only once per
            ' instance for validation.
            If (m_paramvalues Is Nothing) Then
                m_paramvalues = IGPFunction_ParameterInfo
            End If

            ' The returned messages are indexed like the parameters, which lets ReplaceError(i,
            ' ...) target a specific parameter.
            messages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To m_paramvalues.Count - 1
                Dim param As IGPParameter = CType(m_paramvalues.Element(i), IGPParameter)
                Dim paramvalue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                m_GPValue = m_gpUtilities.UnpackGPValue(paramvalue)

                Dim message As IGPMessage = messages.GetMessage(i)
                If Not (m_GPValue.IsEmpty()) Then
                    If i = 0 Then
                        ' inFC is decoded only when the input exists. Otherwise it stays Nothing,
                        ' which skips the spatial reference comparison below.
                        If (m_gpUtilities.Exists(m_GPValue)) Then
                            Dim inFClassString As String = m_GPValue.GetAsText
                            If inFClassString.Contains(ResourceLoader.GetString(53818)) = True Then inFClassString = PathNormalizer.CleanString(inFClassString)
                            m_gpUtilities.DecodeFeatureLayer(m_GPValue, inFC, Nothing)
                        End If
                    ElseIf i = 1 Then
                        If (m_gpUtilities.Exists(m_GPValue)) Then
                            Dim inCutterFCString As String = m_GPValue.GetAsText
                            If inCutterFCString.Contains(ResourceLoader.GetString(53818)) = True Then inCutterFCString = PathNormalizer.CleanString(inCutterFCString)
                            m_gpUtilities.DecodeFeatureLayer(m_GPValue, inCutterFC, Nothing)

                            'check spatial reference
                            If inFC IsNot Nothing Then
                                Dim pOutputSpaticalReference As ISpatialReference = (CType(inFC, IGeoDataset)).SpatialReference
                                Dim pOutputSpaticalReference1 As ISpatialReference = (CType(inCutterFC, IGeoDataset)).SpatialReference
                                ' A mismatch marks the cutter parameter, index 1, as the one in
                                ' error.
                                If Not NativeMethods.AreSpatialReferencesEqual(pOutputSpaticalReference, pOutputSpaticalReference1) Then messages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                            End If
                        End If
                    ElseIf i = 2 Then
                        'Check whether featureclass is a geodatabase feature class.
                        Dim outputFCString As String = m_GPValue.GetAsText
                        If outputFCString.Contains(ResourceLoader.GetString(53818)) = True Then outputFCString = PathNormalizer.CleanString(outputFCString)

                        ' An empty file type means the path was not recognised, and the output
                        ' schema is left as the framework produced it.
                        Dim FileType As String = FieldHelper.GetFileTypeFromFileName(outputFCString)
                        If FileType <> String.Empty Then
                            Dim gpValue As IGPValue
                            ' The output's fields and shape type are taken from the input at index
                            ' 0. If that value does not decode to a table, the loop ends without
                            ' touching the output.
                            Dim geodatabaseParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            gpValue = m_gpUtilities.UnpackGPValue(geodatabaseParam)
                            Dim anOutputDETable As IDETable = m_gpUtilities.DecodeDETable(gpValue)
                            If anOutputDETable Is Nothing Then Exit For

                            Dim anOutputDEFeatureClass As IDEFeatureClass = CType(anOutputDETable, IDEFeatureClass)

                            Dim pFieldsEdit As IFieldsEdit = CType(anOutputDETable.Fields, IFieldsEdit)
                            ' The clone is adjusted so the input's own field definitions stay
                            ' unchanged.
                            Dim pClone As IClone = CType(pFieldsEdit, IClone)
                            Dim clonedFields As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            Dim renamedFields1 As IFields = Nothing
                            ' There are three outcomes. The geodatabase type gets CreateFieldsGDB;
                            ' the two other recognised types get CreateFieldsSHP after a field
                            ' check; any other type becomes an error on the output parameter.
                            If FileType = ResourceLoader.GetString(62093) Then
                                renamedFields1 = FieldHelper.CreateFieldsGDB(CType(clonedFields, IFields), Nothing)
                            ElseIf FileType = ResourceLoader.GetString(66182) Or FileType = ResourceLoader.GetString(62112) Then
                                Dim HasID As Boolean = True
                                ' HasID starts as True and is only acted on when
                                ' CheckShapefileFields returns True. If it comes back False, the
                                ' output is rejected.
                                If FieldHelper.CheckShapefileFields(outputFCString, HasID) Then
                                    If Not HasID Then
                                        messages.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                renamedFields1 = FieldHelper.CreateFieldsSHP(CType(clonedFields, IFields))
                            Else
                                messages.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If

                            ' If the helper returns Nothing, the unmodified clone is kept.
                            If renamedFields1 IsNot Nothing Then clonedFields = CType(renamedFields1, IFieldsEdit)

                            ' The output value is cloned, given the input's shape type and the
                            ' adjusted fields, then packed back into paramvalue. The dialog
                            ' therefore shows the proposed schema.
                            Dim poutFClass As IGPValue = CType(CType(m_GPValue, IClone).Clone, IGPValue)
                            CType(poutFClass, IDEFeatureClass).ShapeType = anOutputDEFeatureClass.ShapeType

                            anOutputDETable = CType(poutFClass, IDETable)
                            anOutputDETable.Fields = CType(clonedFields, IFields)
                            poutFClass = CType(anOutputDETable, IGPValue)

                            m_gpUtilities.PackGPValue(poutFClass, paramvalue)
                        End If
                    End If
                End If
            Next

            Return messages
        Catch
            ' Any exception becomes a single error containing Err.Description instead of
            ' propagating to the framework.
            messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return (messages)
        End Try
    End Function

    ''' <summary>
    ''' Steps run in this order: decode the inputs, resolve overwrite, check licence keys, delete
    ''' the old output, open progress, partition, report. bProgressOpen records whether progress was
    ''' started so the handler can close it.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim bProgressOpen As Boolean = False
        Try
            ' This local shadows the field of the same name, so execution uses only the values
            ' passed in.
            Dim m_paramvalues As IArray = paramvalues
            Dim in_FC As IFeatureClass = Nothing
            Dim in_CutterFC As IFeatureClass = Nothing

            Dim OutputFClass As IFeatureClass

            'Get Input Layer(Featureclass)
            Dim param As IGPParameter = CType(m_paramvalues.Element(0), IGPParameter)
            m_GPValue = param.Value
            ' Values wired through model variables arrive as IGPVariable and must be unpacked
            ' before decoding.
            If TypeOf m_GPValue Is IGPVariable Then m_GPValue = m_gpUtilities.UnpackGPValue(m_GPValue)
            m_gpUtilities.DecodeFeatureLayer(m_GPValue, in_FC, Nothing)

            'Get Cutter Layer(Featureclass)
            param = CType(m_paramvalues.Element(1), IGPParameter)
            m_GPValue = param.Value
            If TypeOf m_GPValue Is IGPVariable Then m_GPValue = m_gpUtilities.UnpackGPValue(m_GPValue)
            m_gpUtilities.DecodeFeatureLayer(m_GPValue, in_CutterFC, Nothing)

            'Get Output Feature Class From String
            param = CType(m_paramvalues.Element(2), IGPParameter)
            m_GPValue = param.Value
            If TypeOf m_GPValue Is IGPVariable Then m_GPValue = m_gpUtilities.UnpackGPValue(m_GPValue)

            Dim outputFC As String = m_GPValue.GetAsText
            'Output Feature Class
            Dim output_Workspace_factory As IGeoProcessorSettings
            output_Workspace_factory = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is accepted only when OverwriteOutput is on; otherwise the tool
            ' stops with an error. The deletion itself is deferred until after the licence checks,
            ' so a failed check leaves existing data in place.
            If m_gpUtilities.Exists(m_GPValue) Then
                If output_Workspace_factory.OverwriteOutput = True Then
                    pOutVal = m_GPValue
                Else
                    message.AddError(2, outputFC & ResourceLoader.GetString(153605))
                    Return
                End If
            End If

            ' Execution stops with the unlock error unless this sum of LookupTables.Offsets
            ' entries equals 10. Nothing is deleted or written in that case.
            If (Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10)) Then
                NativeMethods.ShowUnlockError(ResourceLoader.GetString(148))
                Return
            End If

            If (Not KeyTable.IsKeyValid(KeyTable.GetExtensionKey())) Then
                NativeMethods.ShowUnlockError(ResourceLoader.GetString(148))
                Return
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFC & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim CodeReplacementName1 As String = ResourceLoader.GetString(155425)
            Dim LayerName1 As String = IGPFunction_DisplayName
            ' From here on a progress display is considered open, so every exit path must post the
            ' closing update.
            DialogHelper.AddReplacementByName(ResourceLoader.GetString(155480), LayerName1, True)
            bProgressOpen = True

            'Carry out function
            OutputFClass = PolygonGeneralizer.PartitionPolygons(in_FC, in_CutterFC, outputFC)
            ' A Nothing result means the partition failed. The tool then adds an error built from
            ' resource text and the display name, posts a failure update, and closes progress with
            ' an empty value.
            If OutputFClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & LayerName1 & CodeReplacementName1)

                DialogHelper.AddReplacementByName(ResourceLoader.GetString(54021), LayerName1, True)
                DialogHelper.AddReplacementByName(ResourceLoader.GetString(54036), "", False)
                Return
            End If

            ' On success, a completion update is posted and followed by the same closing call as
            ' the failure path.
            DialogHelper.AddReplacementByName(ResourceLoader.GetString(54127), LayerName1, True)
            DialogHelper.AddReplacementByName(ResourceLoader.GetString(54036), "", False)
        Catch
            message.AddError(2, ResourceLoader.GetString(158571) & Err.Description)
            ' Progress is closed only if it was opened, so failures during decoding or licence
            ' checks send no stray close.
            If bProgressOpen Then DialogHelper.AddReplacementByName(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub
#End Region
End Class
End Namespace
