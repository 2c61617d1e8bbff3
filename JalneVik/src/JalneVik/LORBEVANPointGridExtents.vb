' Defines a geoprocessing tool that creates a point grid feature class covering an envelope, with
' cell spacing in X and optionally in Y. ParameterInfo declares seven parameters by position, and
' Validate and Execute read them by those same indexes. Validate rebuilds the output schema as a
' point feature class with three fields. When an input feature layer is picked, Validate also
' fills the envelope parameter with that layer's extent, unless the user has already edited it.
' Execute applies defaults, passes two license checks, deletes an existing output when overwriting
' is allowed, and hands everything to FeatureClassFactory.CreateRasterGrid.
Imports System.Reflection
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implementing IGPToolBackground lets the geoprocessing host ask whether this tool may run in
''' background processing.
''' </summary>
Public Class LORBEVANPointGridExtents
    Implements IGPFunction
    Implements IGPToolBackground

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The answer is read fresh from NativeMethods on every call. The setter stores
            ' nothing, so assigning a value does not change what is returned.
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property


#Region "IGPFunction Interface Implementation"

    ''' <summary>
    ''' Scratch value that Validate and Execute reuse for whichever parameter they are reading at
    ''' the moment; it carries no meaning between calls.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Parameter definitions, built from ParameterInfo by the first Validate call and reused
    ''' afterwards. Validate indexes this array in step with paramvalues, so both must keep the same
    ''' seven-entry order.
    ''' </summary>
    Private vars As IArray 'Array to store general Variables
    Private gpUtil As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' The last input-layer value Validate reacted to. It is compared by reference, so the envelope
    ''' is refilled only when a different layer object arrives.
    ''' </summary>
    Private pLastInput As IGPValue = Nothing
    '
    '*** GP Function Methodes and Properties
    '
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(24373)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Dim nameId As Integer = 63
            Return CType(NameFactory.CreateFunctionName(nameId), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1095
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The application directory path and the resource string are joined directly, with no
            ' separator inserted between them.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(189298)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(4054)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returns Nothing, so no custom dialog class is named for this tool.
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsToolLicensed()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Validate and Execute read these positions by number: 0 is the output point feature
            ' class, 1 the spatial reference, 2 one of three layer-type strings, 3 the optional
            ' input layer, 4 the envelope, 5 the X spacing and 6 the optional Y spacing.
            ' Reordering them means updating both methods.
            Try
                Dim parameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                'Parameter0
                Dim parameter0 As IGPParameterEdit = New GPParameterClass
                With parameter0
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(154044)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameters.Add(parameter0)

                'Parameter1
                Dim parameter1 As IGPParameterEdit = New GPParameterClass
                With parameter1
                    .DataType = New GPSpatialReferenceType
                    .Value = New GPSpatialReference
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(156876)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(158522)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameters.Add(parameter1)

                'Parameter2
                Dim parameter2 As IGPParameterEdit = New GPParameterClass
                With parameter2
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189349)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189368)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' Each code uses the same resource string as both its name and its value, so
                    ' the chosen text is exactly what Execute compares against the three strings.
                    Dim cdoParameterDomain As IGPCodedValueDomain = New GPCodedValueDomain
                    cdoParameterDomain.AddStringCode(ResourceLoader.GetString(55801), ResourceLoader.GetString(55801))
                    cdoParameterDomain.AddStringCode(ResourceLoader.GetString(60890), ResourceLoader.GetString(60890))
                    cdoParameterDomain.AddStringCode(ResourceLoader.GetString(60903), ResourceLoader.GetString(60903))
                    .Domain = CType(cdoParameterDomain, IGPDomain)
                End With
                parameters.Add(parameter2)

                'Parameter3
                Dim parameter3 As IGPParameterEdit = New GPParameterClass
                With parameter3
                    ' Only Validate uses this layer, to seed the envelope; Execute never reads
                    ' position 3.
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(188848)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(188881)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameters.Add(parameter3)

                'Parameter4
                Dim parameter4 As IGPParameterEdit = New GPParameterClass
                With parameter4
                    ' Required even when a layer is given in parameter 3, because Execute takes
                    ' the extent only from this position.
                    .DataType = New GPEnvelopeType
                    .Value = New GPEnvelope
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(188914)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(188914)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameters.Add(parameter4)

                'Parameter5
                Dim parameter5 As IGPParameterEdit = New GPParameterClass
                With parameter5
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189387)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189412)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameters.Add(parameter5)

                'Parameter6
                Dim parameter6 As IGPParameterEdit = New GPParameterClass
                With parameter6
                    ' When this is left empty, Execute reuses the X spacing from parameter 5.
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189437)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189458)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                End With
                parameters.Add(parameter6)

                Return parameters
            Catch
                ' Any exception while building the array returns Nothing instead of propagating.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim emptyMessages As IGPMessages = New GPMessages
        Try
            ' The license check runs first on every validation pass, before any parameter is
            ' examined.
            Call NativeMethods.CheckLicense()

            If vars Is Nothing Then vars = ParameterInfo
            ' InternalValidate does the standard type and required-value checks and produces a
            ' message per parameter. The loop below only adjusts those messages and rewrites some
            ' values.
            emptyMessages = gpUtil.InternalValidate(vars, paramvalues, updateValues, True, envMgr)

            Dim In_param As IGPParameter
            Dim Out_param As IGPParameter
            Dim gpMessage As IGPMessage

            'Check if output exists and set the corr. msg.
            Dim pVariable As IGPValue

            For i As Integer = 0 To vars.Count - 1
                Out_param = CType(vars.Element(i), IGPParameter)
                ' The definition and the runtime value share index i, which is why vars and
                ' paramvalues must line up.
                In_param = CType(paramvalues.Element(i), IGPParameter)
                m_value = gpUtil.UnpackGPValue(In_param)
                gpMessage = emptyMessages.GetMessage(i)

                ' Empty values skip every custom check below, leaving whatever message
                ' InternalValidate produced for them.
                If Not m_value.IsEmpty Then
                    If i = 0 Then
                        Dim pValue As String = m_value.GetAsText
                        ' Paths that contain the embedded-value marker are expanded by
                        ' PathNormalizer before the workspace is looked up.
                        If pValue.Contains(ResourceLoader.GetString(53818)) Then
                            pValue = PathNormalizer.ReplaceEmbeddedValues(pValue)
                        End If
                        Dim workspaceName As String = FieldHelper.GetWorkspace(pValue)
                        ' If no workspace can be resolved, the output schema is left exactly as
                        ' entered.
                        If workspaceName <> String.Empty Then
                            ' A freshly created Fields collection is empty, so each FindField
                            ' below returns -1 and the geometry, integer and double fields are all
                            ' added, in that order.
                            Dim fields As IFields = New ESRI.ArcGIS.Geodatabase.Fields
                            Dim iFieldIndex As Long = fields.FindField(ResourceLoader.GetString(54745))
                            If iFieldIndex = -1 Then
                                Dim fldNew As IField = New ESRI.ArcGIS.Geodatabase.Field
                                CType(fldNew, IFieldEdit).Name = ResourceLoader.GetString(54745)
                                CType(fldNew, IFieldEdit).Type = esriFieldType.esriFieldTypeGeometry
                                CType(fields, IFieldsEdit).AddField(fldNew)
                            End If
                            iFieldIndex = fields.FindField(ResourceLoader.GetString(64580))
                            If iFieldIndex = -1 Then
                                Dim fldNew As IField = New ESRI.ArcGIS.Geodatabase.Field
                                CType(fldNew, IFieldEdit).Name = ResourceLoader.GetString(64580)
                                CType(fldNew, IFieldEdit).Type = esriFieldType.esriFieldTypeInteger
                                CType(fields, IFieldsEdit).AddField(fldNew)
                            End If
                            iFieldIndex = fields.FindField(ResourceLoader.GetString(121932))
                            If iFieldIndex = -1 Then
                                Dim fldNew As IField = New ESRI.ArcGIS.Geodatabase.Field
                                CType(fldNew, IFieldEdit).Name = ResourceLoader.GetString(121932)
                                CType(fldNew, IFieldEdit).Type = esriFieldType.esriFieldTypeDouble
                                CType(fields, IFieldsEdit).AddField(fldNew)
                            End If

                            ' The value is cloned before it is edited, so the schema change is
                            ' made on a copy that is then packed back into the parameter.
                            pVariable = CType(CType(m_value, IClone).Clone, IGPValue)

                            Dim pParameterDataElement As IDEFeatureClass = CType(pVariable, IDEFeatureClass)
                            ' Setting point geometry and the three-field schema here makes the
                            ' output parameter describe a point feature class before Execute runs.
                            pParameterDataElement.ShapeType = esriGeometryType.esriGeometryPoint
                            Dim pTableData As IDETable = CType(pParameterDataElement, IDETable)
                            pTableData.Fields = fields

                            pVariable = CType(pTableData, IGPValue)
                            gpUtil.PackGPValue(pVariable, In_param)
                        End If
                    End If
                    If i = 1 Then
                        'nothing
                    End If
                    If i = 2 Then
                        'nothing
                    End If
                    If i = 3 Then
                        ' Only a layer that exists can be decoded into a feature class whose
                        ' extent can be read.
                        If gpUtil.Exists(m_value) Then
                            ' This is a reference comparison: revalidating with the same layer
                            ' object does nothing, so later passes do not refill the envelope.
                            If Not pLastInput Is m_value Then
                                pLastInput = m_value

                                Dim pOutputLayer As IGPParameter = CType(paramvalues.Element(4), IGPParameter)
                                ' Altered becomes true once the user has set the envelope. The
                                ' layer's extent therefore fills only an envelope the user left
                                ' alone.
                                If Not pOutputLayer.Altered Then
                                    Dim pFClass As IFeatureClass = Nothing
                                    Dim pQueryFilter As IQueryFilter = Nothing
                                    ' DecodeFeatureLayer returns the layer's feature class through
                                    ' the ByRef argument, and the full dataset extent is then read
                                    ' from that feature class.
                                    gpUtil.DecodeFeatureLayer(m_value, pFClass, pQueryFilter)
                                    Dim pGeoDS As IGeoDataset = CType(pFClass, IGeoDataset)

                                    Dim outEnv As IGPEnvelope = New GPEnvelope
                                    outEnv.Extent = pGeoDS.Extent
                                    Dim outValue As IGPValue = CType(outEnv, IGPValue)
                                    gpUtil.PackGPValue(outValue, pOutputLayer)
                                    ' Validation is rerun after packing so the messages reflect
                                    ' the newly filled envelope rather than an empty required
                                    ' value. emptyMessages is replaced here, so later indexes read
                                    ' their messages from the new set.
                                    emptyMessages = gpUtil.InternalValidate(vars, paramvalues, updateValues, True, envMgr)
                                End If
                            End If
                        End If
                    End If
                    If i = 4 Then
                        'Nothing
                    End If
                    If i > 4 Then
                        ' Applies to the spacing parameters 5 and 6. A value of -10 turns that
                        ' parameter's message into an error that starts with its display name,
                        ' while 0 passes. Text that is not numeric throws and is handled by the
                        ' catch block.
                        If (CDbl(m_value.GetAsText) < 0) Then emptyMessages.ReplaceError(i, 2, Out_param.DisplayName & ResourceLoader.GetString(153445))
                    End If
                End If
            Next
            Return emptyMessages
        Catch ex As Exception
            ' Any exception, including a failed numeric conversion, adds one error built around
            ' Err.Description and still returns the messages gathered so far.
            emptyMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return emptyMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim SpatialRef As ISpatialReference = Nothing
        Dim pEnvelope As IEnvelope = Nothing
        ' Records whether the status bar was started, so the catch block closes it only when this
        ' method opened it.
        Dim bProgressOpen As Boolean = False
        Try
            ' From here on a local vars holds the runtime values; the field keeps the definitions
            ' that Validate built.
            Dim vars As IArray = paramvalues

            Dim In_paramvar As IGPParameter = CType(vars.Element(0), IGPParameter)
            m_value = In_paramvar.Value

            ' A value can arrive wrapped as an IGPVariable, so each parameter is unwrapped to its
            ' underlying value before use.
            If TypeOf (m_value) Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If

            Dim fcName As String = m_value.GetAsText
            Dim gpEnvironmentManager As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered at this point. Deletion waits until both
            ' license checks pass, so a failed check leaves the existing output untouched.
            If gpUtil.Exists(m_value) Then
                If gpEnvironmentManager.OverwriteOutput Then
                    pOutVal = m_value
                Else
                    ' Without overwrite permission the tool stops with an error before any other
                    ' parameter is read.
                    message.AddError(2, fcName & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'Parameter 1
            In_paramvar = CType(vars.Element(1), IGPParameter)
            m_value = In_paramvar.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            If m_value.IsEmpty() Then
                ' An empty spatial reference becomes an unknown coordinate system rather than
                ' Nothing.
                SpatialRef = New UnknownCoordinateSystemClass
            Else
                Dim SpatRef As IGPSpatialReference = CType(m_value, IGPSpatialReference)
                SpatialRef = SpatRef.SpatialReference
            End If

            'Parameter 2
            In_paramvar = CType(vars.Element(2), IGPParameter)
            m_value = In_paramvar.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            Dim strTypeLayer As String = m_value.GetAsText
            ' Any text other than the three domain strings falls back to the second entry of
            ' parameter 2's coded domain.
            If strTypeLayer <> ResourceLoader.GetString(60890) AndAlso strTypeLayer <> ResourceLoader.GetString(55801) AndAlso strTypeLayer <> ResourceLoader.GetString(60903) Then
                strTypeLayer = ResourceLoader.GetString(60890)
            End If

            'Parameter 4
            In_paramvar = CType(vars.Element(4), IGPParameter)
            m_value = In_paramvar.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            ' An empty envelope leaves pEnvelope as Nothing, and it is passed to CreateRasterGrid
            ' in that state.
            If Not m_value.IsEmpty Then
                Dim gpenv As IGPEnvelope = CType(m_value, IGPEnvelope)
                pEnvelope = gpenv.Extent
            End If

            'Parameter 5
            In_paramvar = CType(vars.Element(5), IGPParameter)
            m_value = In_paramvar.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            ' Converting the text throws on non-numeric input, and that failure is reported by the
            ' catch block.
            Dim doubleX As Double = CType(m_value.GetAsText, Double)

            'Parameter 6
            In_paramvar = CType(vars.Element(6), IGPParameter)
            m_value = In_paramvar.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            Dim doubleY As Double
            ' With X set to 25 and Y left empty, the spacing becomes 25 by 25. With X at 25 and Y
            ' at 10, the two spacings stay separate.
            If Not m_value.IsEmpty Then
                doubleY = CType(m_value.GetAsText, Double)
            Else
                doubleY = doubleX
            End If

            '
            '*** Checking Licensing
            '

            'General Functions License Code
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) = False Then
                Call NativeMethods.ShowCriticalMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' As with the table test just above, a failed license check shows a critical message
            ' and exits without adding anything to message. No output has been deleted yet at this
            ' point.
            If KeyTable.CheckLicensedControl(KeyTable.CheckLicense()) = False Then
                Call NativeMethods.ShowCriticalMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The existing output is deleted only after licensing has passed, and a warning
            ' records that it is being replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(fcName & ResourceLoader.GetString(153542))
                gpUtil.Delete(pOutVal)
            End If

            '
            '*** Function Code
            '
            Dim TextOperation As String = ResourceLoader.GetString(155425)
            Dim ToolName As String = DisplayName
            'Start Operation
            Call DialogHelper.SetStatusBar(ResourceLoader.GetString(155480), ToolName, True)
            ' Set immediately after the status bar starts, so any later exception closes the
            ' status bar.
            bProgressOpen = True
            'Run function
            Dim outputFeatureClass As IFeatureClass = FeatureClassFactory.CreateRasterGrid(fcName, pEnvelope, SpatialRef, strTypeLayer, doubleX, doubleY)
            ' CreateRasterGrid receives the output name, the envelope, the spatial reference, the
            ' layer type and both spacings. A return of Nothing means the grid was not created and
            ' is reported as an error.
            If outputFeatureClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & ToolName & TextOperation)
                ' Both branches end the same way: they set a status text for the tool, then close
                ' the progress display with the 54036 text and False.
                Call DialogHelper.SetStatusBar(ResourceLoader.GetString(54021), ToolName, True)
                Call DialogHelper.SetStatusBar(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                'Stop Operation
                Call DialogHelper.SetStatusBar(ResourceLoader.GetString(54127), ToolName, True)
                Call DialogHelper.SetStatusBar(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If
        Catch ex As Exception
            'Message Error
            message.AddError(2, ResourceLoader.GetString(189479) & Err.Description)
            ' The status bar is closed only if it had been opened, so errors raised while reading
            ' parameters or checking licenses leave it alone.
            If bProgressOpen Then Call DialogHelper.SetStatusBar(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

#End Region

End Class
End Namespace
