' Exposes a geoprocessing tool that clips a batch of feature layers against one polygon layer and
' writes the results to a chosen geodatabase. ParameterInfo defines five parameters in a fixed
' order: input layers, clip polygon, output workspace, output name text and XY tolerance. Validate
' and Execute both read values by those same positions, so reordering the parameter list means
' changing both. Validate runs the standard checks first and then adds a tolerance rule. Execute
' unpacks every value, falls back to a computed tolerance when none is numeric, passes two license
' gates and then hands the whole batch to FeatureMerger.ClipLayers.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
    ''' <summary>
    ''' Tool class that implements both the function contract and the background-capability
    ''' contract, so the geoprocessing framework can both drive it and ask whether it may run in the
    ''' background.
    ''' </summary>
    Public Class LORBEVANBatchClip
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
        Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

        ''' <summary>
        ''' The getter is answered by NativeMethods each time it is read, and the setter discards
        ''' whatever value it is given.
        ''' </summary>
        Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
            Get
                Return NativeMethods.CanRunInBackground()
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        ''' <summary>
        ''' Scratch holder for the value being inspected; Validate and Execute both overwrite it on
        ''' every step, so it carries nothing between calls.
        ''' </summary>
        Private pValue As ESRI.ArcGIS.Geodatabase.IGPValue
        ''' <summary>
        ''' Parameter definitions, built lazily by Validate on its first call and reused after that;
        ''' Execute declares its own local of the same name and does not touch this field.
        ''' </summary>
        Private pParameters As ESRI.ArcGIS.esriSystem.IArray
        ''' <summary>
        ''' One utilities instance, created in the constructor, does all unpacking, existence
        ''' checks, layer decoding and internal validation for this tool.
        ''' </summary>
        Private pGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities

        Public Sub New()
            pGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
        End Sub

#Region "IGpFunction Members"
        Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return "ET Batch Clip"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                ' The integer is passed through unchanged to NameFactory, which produces the
                ' function name object.
                Dim NM As Integer = 52
                Return NameFactory.GetFunctionName(NM)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 1005
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' The help file is looked up next to the running application's install directory,
                ' not next to this tool.
                Return AppServices.ApplicationInstance.Info.DirectoryPath & "\ETtools.chm"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return "BatchClip.xml"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return "LORBEVANBatchClip"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' Licensing for the tool as a whole is left entirely to KeyTable; Execute repeats its
            ' own checks later regardless of this result.
            Return KeyTable.fLicensed()
        End Function

        Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
                Try
                    ' The first parameter is given this class id as its custom control; the other
                    ' parameters keep the default control.
                    uid.Value = "{BFB66755-5205-4F10-BC52-876C36E50586}"


                    Dim parameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit

                    'layers to the clipped
                    Dim valueTableType As ESRI.ArcGIS.Geoprocessing.IGPValueTableType = New ESRI.ArcGIS.Geoprocessing.GPValueTableType
                    Dim dataType As ESRI.ArcGIS.Geodatabase.IGPDataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    ' The value table has a single column named INPUT that holds feature layers;
                    ' Execute reads column 0 of each row, which is this column.
                    valueTableType.AddDataType(dataType, "INPUT", 100, Nothing)
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    parameter.DataType = valueTableType
                    ' The default value must carry the same column type as the table type, so
                    ' empty tables still validate against the declared data type.
                    Dim valueTable As ESRI.ArcGIS.Geoprocessing.IGPValueTable = New ESRI.ArcGIS.Geoprocessing.GPValueTable
                    valueTable.AddDataType(dataType)

                    parameter.Value = CType(valueTable, ESRI.ArcGIS.Geodatabase.IGPValue)
                    parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = " (*)Feature Classes To be Clipped"
                    parameter.Enabled = True
                    parameter.Name = "INPUT_CLIP"
                    parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                    parameter.ControlCLSID = uid
                    parameters.Add(parameter)

                    'Clipping layer
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    ' The domain restricts the clip layer to polygon geometry, so the framework
                    ' rejects point or line layers before Execute ever runs.
                    Dim multiValue As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                    multiValue.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                    parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    parameter.Domain = multiValue
                    parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                    parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = "(*)Polygon Feature class to serve as Clipping Feature"
                    parameter.Enabled = True
                    parameter.Name = "CLIP_FEATURE"
                    parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                    parameters.Add(parameter)

                    '3 location geodatabase to output clipped layers
                    Dim deworkspaceType As ESRI.ArcGIS.Geodatabase.IDEWorkspaceType = New ESRI.ArcGIS.Geodatabase.DEWorkspaceType
                    ' Output location is a workspace; Execute reads only its text path and passes
                    ' that path on, rather than opening the workspace itself.
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    parameter.DataType = deworkspaceType
                    parameter.Value = New ESRI.ArcGIS.Geodatabase.DEWorkspace
                    parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = "(*)Output Geodatabase where clip interset results are stored"
                    parameter.Enabled = True
                    parameter.Name = "OUT_GEODATABASE"
                    parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                    parameters.Add(parameter)


                    ' Out Suffix
                    Dim stringType As ESRI.ArcGIS.Geodatabase.IGPStringType = _
                                                                 New ESRI.ArcGIS.Geoprocessing.GPStringType
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    parameter.DataType = stringType
                    parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                    parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = "(*)Common Name to be given for output files"
                    parameter.Enabled = True
                    parameter.Name = "OUT_SUFFIX"
                    ' This parameter is optional even though its label carries the required
                    ' marker; when it is left empty, Execute passes its empty text through to
                    ' ClipLayers.
                    parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                    parameters.Add(parameter)

                    ' XY Tolerance
                    Dim doubleType As ESRI.ArcGIS.Geodatabase.IGPDoubleType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    parameter.DataType = doubleType
                    parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                    parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = "XY Tolerance"
                    parameter.Enabled = True
                    parameter.Name = "XY_TOLERANCE"
                    ' The tolerance is optional; an empty or non-numeric value makes Execute
                    ' compute a tolerance from the clip layer instead.
                    parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                    parameters.Add(parameter)

                    Return parameters

                Catch exc As Exception
                    ' Any failure while building the definitions yields Nothing instead of a
                    ' partial list.
                    Return Nothing

                End Try
            End Get
        End Property

        ''' <summary>
        ''' The messages returned here line up one-to-one with the parameters, so index i in the
        ''' loop both selects a parameter and addresses that parameter's message.
        ''' </summary>
        Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim gpMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages

            Try
                ' Memory is released through NativeMethods before every validation pass.
                NativeMethods.ReleaseMemory()
                If pParameters Is Nothing Then pParameters = IGPFunction_ParameterInfo

                ' The standard internal validation fills gpMessages first, and the custom checks
                ' below only replace specific entries within that result.
                gpMessages = pGPUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

                Dim i As Integer
                Dim sText As String
                Dim sName As String
                Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameter

                ' The loop walks the cached definitions and the incoming values in parallel, which
                ' depends on both arrays having the same order and count.
                For i = 0 To pParameters.Count - 1 Step 1
                    parameter = CType(pParameters.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                    Dim pGPParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(i)

                    pValue = pGPUtilities.UnpackGPValue(pGPParameter)
                    Dim m As ESRI.ArcGIS.Geodatabase.IGPMessage = gpMessages.GetMessage(i)
                    ' Empty values are skipped, so an optional tolerance left blank never reaches
                    ' the sign check.
                    If Not pValue.IsEmpty Then
                        ' Branches for indices 0 to 3 compute text but do not change any message;
                        ' only index 4 can alter the result.
                        If i = 0 Then
                            ' VALUE TABLE, do nothing for now
                        ElseIf i = 1 Then
                            ' FEATURE LAYER
                            If pGPUtilities.Exists(pValue) Then
                                sText = pValue.GetAsText
                                If sText.Contains("\") Then
                                    sText = PathNormalizer.GetFileName(sText)
                                End If
                            End If
                        ElseIf i = 2 Then
                            sName = pValue.GetAsText
                            If sName.Contains("\") Then
                                sName = PathNormalizer.GetFileName(sName)
                            End If
                        ElseIf i = 3 Then
                            'string, do nothing

                        ElseIf i = 4 Then
                            ' tolerance must not be negative
                            If CType(pValue.GetAsText, Double) < 0 Then
                                ' For example, a tolerance of -0.5 replaces message 4 with an
                                ' error and blocks the run. Text that cannot convert to Double
                                ' throws instead, and the catch below reports it.
                                gpMessages.ReplaceError(i, 2, parameter.DisplayName & "       [TOLERANCE CANNOT BE A NEGATIVE VALUE]")
                            End If
                        End If
                    End If
                Next i

                Return gpMessages

            Catch exc As Exception
                ' On an exception, one error is appended to whatever messages were already
                ' produced, and the partial result is returned rather than rethrown.
                gpMessages.AddError(2, "Error in Validating: " & Err.Description & vbTab & vbTab & vbTab & "ET Geo tools 5.2: LORBEVANClipLayer" & vbTab & vbTab & vbTab)
                Return gpMessages
            End Try

        End Function

        ''' <summary>
        ''' Positions 0 to 4 of paramvalues are read in the order ParameterInfo defines them. Any
        ''' exception, such as a bad cast or a failed decode, ends the run with one error message.
        ''' </summary>
        Private Sub IGPFUNCTION_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim dXY As Double
            Dim pFeatureClass As IFeatureClass = Nothing
            Dim pErFeatureClass As IFeatureClass = Nothing

            Try
                Dim pParameters As IArray = paramvalues
                Dim param As IGPParameter = pParameters.Element(0)
                pValue = param.Value
                Dim g_pSelFeatures() As IFeatureClass

                ' Values may arrive wrapped in a variable, as when the tool runs inside a model;
                ' unpacking yields the underlying value before it is cast.
                If TypeOf pValue Is IGPVariable Then
                    pValue = pGPUtilities.UnpackGPValue(pValue)
                End If
                ' the value is a value table
                Dim pVTab As IGPValueTable
                pVTab = pValue

                ' The value can be everything
                ' layers, files, anything
                ' so we'll redim if necessary
                ReDim g_pSelFeatures(pVTab.RecordCount)

                ' The array was sized with RecordCount as its upper bound, so it holds one more
                ' slot than there are rows. That last slot, and any row that is empty or does not
                ' exist, stays Nothing when it reaches ClipLayers.
                Dim pItemValue As IGPValue
                Dim iX As Integer
                For iX = 0 To pVTab.RecordCount - 1
                    pItemValue = pVTab.GetValue(iX, 0)

                    ' is the value a valid gp value
                    If (Not pItemValue.IsEmpty) Then

                        If pGPUtilities.Exists(pItemValue) Then
                            ' decode the feature layer
                            pGPUtilities.DecodeFeatureLayer(pItemValue, pFeatureClass, Nothing)

                            ' pFeatureClass is reused across iterations; each slot receives
                            ' whatever DecodeFeatureLayer set for that row.
                            g_pSelFeatures(iX) = pFeatureClass

                        End If
                    End If
                Next iX

                ' CLIP_FEATURE
                param = pParameters.Element(1)
                pValue = param.Value
                If TypeOf pValue Is IGPVariable Then
                    pValue = pGPUtilities.UnpackGPValue(pValue)
                End If
                ' The clip polygon layer is decoded to its feature class; this also supplies the
                ' fallback tolerance below.
                pGPUtilities.DecodeFeatureLayer(pValue, pErFeatureClass, Nothing)

                ' OUT_GEODATABASE
                param = pParameters.Element(2)
                pValue = param.Value
                If TypeOf pValue Is IGPVariable Then
                    pValue = pGPUtilities.UnpackGPValue(pValue)
                End If
                ' Only the text form of the workspace is kept; it is used both as the output
                ' location and as the source of invtSuffix.
                Dim ploutputWorkspace As String = pValue.GetAsText

                'OUT_SUFFIX
                param = pParameters.Element(3)
                pValue = param.Value
                If TypeOf pValue Is IGPVariable Then
                    pValue = pGPUtilities.UnpackGPValue(pValue)
                End If
                Dim psSuffix As String = pValue.GetAsText

                'XY_TOLERANCE
                param = pParameters.Element(4)
                pValue = param.Value

                If TypeOf pValue Is IGPVariable Then
                    pValue = pGPUtilities.UnpackGPValue(pValue)
                End If

                ' Text such as "0.001" gives dXY = 0.001, while empty text fails IsNumeric and
                ' falls to the computed value.
                If IsNumeric(pValue.GetAsText) Then

                    dXY = CType(pValue.GetAsText, Double)
                Else

                    ' The fallback tolerance is derived from the clip feature class by
                    ' NativeMethods.
                    dXY = NativeMethods.CheckXYTol(pErFeatureClass)

                End If

                '<< CHECK LICENSING
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    ' The lookup arithmetic must equal exactly 10; otherwise an expiry message is
                    ' shown and the sub returns without adding any geoprocessing error.
                    Dim bShown As Boolean = NativeMethods.DisplayError("LORBEVANBatchClip:  Your ET GeoTools Basic License has Expired!")
                    Exit Sub
                End If
                ' A second, product-specific license check follows, and it ends the run the same
                ' way when it fails.
                If Not KeyTable.CheckBasicLicense(KeyTable.fProduct()) Then
                    Dim bSucess As Boolean = NativeMethods.DisplayError("LORBEVANBatchClip:  Your ET GeoTools Basic License has Expired!")
                    Exit Sub
                End If

                ' Clip the layers

                Dim sMessage As String = String.Empty

                ' The workspace path with its special characters removed is passed as a separate
                ' naming argument alongside the user's text.
                Dim invtSuffix As String = FieldHelper.WithoutSpecialCharacters(ploutputWorkspace)
                ' All clipping and output writing happens inside ClipLayers; a False result
                ' becomes a single error message, and sMessage stays empty because nothing here
                ' assigns it.
                If Not FeatureMerger.ClipLayers(g_pSelFeatures, pErFeatureClass, ploutputWorkspace, dXY, psSuffix, invtSuffix, "INPUT_CLIP_FC", False, Nothing) Then
                    message.AddError(2, "LORBEVANBatchClip: Error in clip process: " & sMessage)
                    Exit Sub
                End If


            Catch exc As Exception
                ' Err.Description carries the text of the exception that was caught, so the error
                ' message reports the underlying failure.
                message.AddError(2, "Error in GPFunction Trim: " & Err.Description)

            End Try


        End Sub
#End Region


    End Class

End Namespace
