' Provides a geoprocessing tool that builds a polygon feature class from a TIN by handing the
' input TIN's folder, its spatial reference, the output path and two numeric settings to
' AppPaths.CreateTinToPoly3D. ParameterInfo declares four parameters in a fixed order: input TIN,
' output feature class, then two optional doubles. Validate and Execute both read them by position
' 0 to 3, so any reordering must be made in all three places. Validate runs the framework's own
' checks, rejects inputs that are not TIN types and writes a polygon schema into the output value
' so the framework can see it before the tool runs. Execute reads the values and applies defaults,
' checks the key and product, deletes existing output only when overwriting is allowed, then runs
' the conversion while status dialogs report progress.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto

Imports App

Namespace JalneVik
''' <summary>
''' The framework talks to this class through IGPFunction and IGPToolBackground; it asks
''' ParameterInfo for definitions, calls Validate as the user edits values and calls Execute to run
''' the tool.
''' </summary>
Public Class LORBEVANEsriTINToPolygonZ
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch holder for the parameter value being examined. Validate and Execute overwrite it for
    ''' each parameter in turn, so it carries nothing useful from one call to the next.
    ''' </summary>
    Private oData As IGPValue
    ''' <summary>
    ''' Validate fills this with the parameter definitions on first use. Execute reads the runtime
    ''' values from a local array, so any later Validate call still works from the definitions.
    ''' </summary>
    Private oParams As IArray
    ''' <summary>
    ''' A single helper instance serves both methods for unpacking and packing values, existence
    ''' checks, opening datasets, decoding layers and deleting output.
    ''' </summary>
    Private pGPUtilities As GPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' Background execution is decided entirely by NativeMethods. The setter discards anything
    ''' assigned to it, so the framework cannot switch this on or off.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return "LORBEVANEsriTINToPolygonZName_DisplayName"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
        Get
            Dim argIndex As Integer = 91
            ' The full name comes from the shared NameFactory, looked up by a fixed index.
            Return NameFactory.EnumGPFullName_BtwNumbers(argIndex)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1047
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
        Get
            ' The help file is resolved relative to the directory the running application was
            ' loaded from, so it must be deployed beside the assembly.
            Return My.Application.Info.DirectoryPath & "\ArcToolboxHelp.chm"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return "LORBEVANEsriTINToPolygonZName_MetadataFile"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
        Get
            Return "LORBEVANEsriTINToPolygonZName"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its standard parameter dialog.
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.CheckLicenses; this tool adds no checks of its
        ' own here.
        Return KeyTable.CheckLicenses()
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' Parameters are added in the order Validate and Execute rely on: index 0 input
                ' TIN, 1 output feature class, 2 and 3 the two optional doubles.
                Dim pFields As IArray = New ArrayClass

                'InputTin
                ' Get the basic class of the parameter and set its properties
                Dim inputTIN As IGPParameterEdit = New GPParameterClass
                inputTIN.DataType = New DETinType
                ' This replaces the data type set on the line above, so the type that stays in
                ' effect is the TIN layer type.
                inputTIN.DataType = New GPTinLayerType
                inputTIN.Value = New DETin
                inputTIN.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inputTIN.DisplayName = "Input TIN"
                inputTIN.Enabled = True
                inputTIN.Name = "ETPolyline_InputTIN "
                inputTIN.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Add it to the array
                pFields.Add(inputTIN)


                'OutputFC
                Dim outFC As IGPParameterEdit = New GPParameterClass
                outFC.DataType = New DEFeatureClassType
                outFC.Value = New DEFeatureClass
                outFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                outFC.DisplayName = "Output Feature"
                outFC.Enabled = True
                outFC.Name = "ETGWTinArcType_OutputFC"
                outFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                'Add it to the array
                pFields.Add(outFC)

                'MAXIMUM_HORIZONTAL_ERROR
                Dim azimuth As IGPParameterEdit = New GPParameterClass
                azimuth.DataType = New GPDoubleType
                azimuth.Value = New GPDouble
                azimuth.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                azimuth.DisplayName = "Maximum Horizontal Error"
                azimuth.Enabled = True
                azimuth.Name = "ETGWTinArcType_Azimuth"
                azimuth.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' The domain accepts an empty value and values from 0 to 360, with both ends
                ' included. Execute falls back to 315 when the value is empty.
                Dim oDomain_Azimuth = New GPNumericDomain
                oDomain_Azimuth.AllowEmpty = True
                oDomain_Azimuth.LowLimit = 0
                oDomain_Azimuth.LowLimitInclusive = True
                oDomain_Azimuth.SetHighLimit(True, 360)
                azimuth.Domain = oDomain_Azimuth
                'Add it to the array
                pFields.Add(azimuth)

                'MAXIMUM_VERTICAL_ERROR
                Dim vertices As IGPParameterEdit = New GPParameterClass
                vertices.DataType = New GPDoubleType
                vertices.Value = New GPDouble
                vertices.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                vertices.DisplayName = "Maximum Vertical Error"
                vertices.Enabled = True
                vertices.Name = "ETGWTinArcType_Vertices"
                vertices.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Same pattern as the previous domain but capped at 90, both ends included.
                ' Execute falls back to 45 when the value is empty.
                Dim oDomain_Vertices = New GPNumericDomain
                oDomain_Vertices.AllowEmpty = True
                oDomain_Vertices.LowLimit = 0
                oDomain_Vertices.LowLimitInclusive = True
                oDomain_Vertices.SetHighLimit(True, 90)
                vertices.Domain = oDomain_Vertices
                'Add it to the array
                pFields.Add(vertices)

                Return pFields
            Catch
                ' Any exception while building the definitions yields Nothing instead of a partial
                ' array, so the caller gets no parameters at all.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim j As Integer
        Dim pInputFC As IFeatureClass = Nothing

        Dim arcMessages As IGPMessages = New GPMessagesClass
        Dim pMessage As IGPMessage
        Dim pGpParam As IGPParameter
        Dim pGPParamNew As IGPParameter
        Dim sLayerName As String = String.Empty

        Try
            '===============================ESRI License===========================================
            NativeMethods.CheckValidProduct()

            ' Builds the definitions only once; oParams keeps them after an Execute.
            If oParams Is Nothing Then oParams = IGPFunction_ParameterInfo
            ' The framework's own validation runs first and produces one message slot per
            ' parameter. The loop below only replaces or adds to those messages.
            arcMessages = pGPUtilities.InternalValidate(oParams, paramvalues, updateValues, True, envMgr)

            ' Walks the definitions by index and reads paramvalues at the same index, so
            ' paramvalues must hold at least as many elements as oParams.
            For j = 0 To oParams.Count - 1
                ' Get the current parameter
                pGpParam = CType(oParams.Element(j), IGPParameter)
                pGPParamNew = CType(paramvalues.Element(j), IGPParameter)
                ' Unpacking resolves variables to their underlying value, so the checks below
                ' always see real data rather than a variable wrapper.
                oData = pGPUtilities.UnpackGPValue(pGPParamNew)

                ' Get the corresponding problem/error from arcMessages
                pMessage = arcMessages.GetMessage(j)
                ' Empty values are skipped here and left to InternalValidate. Indexes 2 and 3 get
                ' no extra checks and rely on their numeric domains.
                If Not oData.IsEmpty Then
                    If j = 0 Then

                        ' *****************************************************************************************************************************
                        If pGPUtilities.Exists(oData) Then
                            Dim sInput As String = oData.GetAsText

                            ' The path is passed through PathNormalizer only when its text
                            ' contains a double backslash; any other path is kept as written.
                            If sInput.Contains("\\") Then
                                sInput = PathNormalizer.ReturnPath(sInput)
                            End If

                            ' Only two data type names are accepted as input. Any other type
                            ' replaces the message at this index with a severity 2 error built
                            ' from the parameter name.
                            If oData.DataType.Name = "TinLayerType" Or oData.DataType.Name = "ETGPESRITinConvertion_InputTIN" Then
                            Else
                                arcMessages.ReplaceError(j, 2, pGpParam.Name + " ETGWGPAreaCommon_FmMessage_ONLYTIN")
                            End If
                        End If
                        ' *****************************************************************************************************************************

                    ElseIf j = 1 Then
                        Dim sFile As String = oData.GetAsText
                        If sFile.Contains("\\") Then
                            sFile = PathNormalizer.ReturnPath(sFile)
                        End If
                        ' An empty name from FieldHelper skips the schema step, so the output
                        ' value is left exactly as the user entered it.
                        Dim sName As String = FieldHelper.ReturnName(sFile)

                        If Not (sName = System.String.Empty) Then
                            Dim lFieldIndex As Long = -1
                            Dim pFields As IFields = Nothing
                            Dim pFieldsEdit As IFieldsEdit = Nothing

                            ' A fresh, empty field collection is built on every Validate call. The
                            ' schema therefore never depends on an existing output table.
                            pFields = New Fields
                            If Not (pFields Is Nothing) Then
                                pFieldsEdit = pFields
                            End If

                            ' Check Add min, max
                            ' OBJECTID
                            lFieldIndex = pFieldsEdit.FindField("OBJECTID")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN1 As IFieldEdit = New Field
                                pFieldN1.Name = "OBJECTID"
                                pFieldN1.Type = esriFieldType.esriFieldTypeOID
                                pFieldsEdit.AddField(pFieldN1)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("ShapeLen")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN4 As IFieldEdit = New Field
                                pFieldN4.Name = "ShapeLen"
                                pFieldN4.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN4)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("MinAltitude")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN5 As IFieldEdit = New Field
                                pFieldN5.Name = "MinAltitude"
                                pFieldN5.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN5)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("MaxAltitude")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN6 As IFieldEdit = New Field
                                pFieldN6.Name = "MaxAltitude"
                                pFieldN6.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN6)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("Minimum")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN7 As IFieldEdit = New Field
                                pFieldN7.Name = "Minimum"
                                pFieldN7.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN7)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("Maximum")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN8 As IFieldEdit = New Field
                                pFieldN8.Name = "Maximum"
                                pFieldN8.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN8)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("Area")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN9 As IFieldEdit = New Field
                                pFieldN9.Name = "Area"
                                pFieldN9.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN9)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("Volume")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN10 As IFieldEdit = New Field
                                pFieldN10.Name = "Volume"
                                ' Volume is declared as a string field, unlike the double fields
                                ' around it.
                                pFieldN10.Type = esriFieldType.esriFieldTypeString
                                pFieldsEdit.AddField(pFieldN10)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("Meanvalue")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN11 As IFieldEdit = New Field
                                pFieldN11.Name = "Meanvalue"
                                pFieldN11.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN11)
                            End If

                            lFieldIndex = pFieldsEdit.FindField("Pixelvalue")
                            If (lFieldIndex = -1) Then
                                Dim pFieldN14 As IFieldEdit = New Field
                                pFieldN14.Name = "Pixelvalue"
                                pFieldN14.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldN14)
                            End If

                            ' The output value is cloned so the schema and shape type are written
                            ' to a copy. The copy is then packed into the parameter instead of
                            ' editing the unpacked value in place.
                            Dim pClone As IClone = CType(CObj(oData), IClone)

                            Dim pValue As IGPValue = CType(pClone.Clone(), IGPValue)

                            Dim pDEFC As IDEFeatureClass = CType(pValue, IDEFeatureClass)
                            ' Declares the output as polygons before the field list is attached
                            ' through the IDETable view of the same object.
                            pDEFC.ShapeType = esriGeometryType.esriGeometryPolygon
                            Dim pDBTable As IDETable = CType(pDEFC, IDETable)
                            pDBTable.Fields = CType(pFields, IFields)

                            Dim pOutFC As IGPValue = CType(pDBTable, IGPValue)
                            ' Packing the modified copy back replaces what the output parameter
                            ' held, so the framework sees the declared polygon schema.
                            pGPUtilities.PackGPValue(pOutFC, CObj(pGPParamNew))

                        End If


                    ElseIf j = 2 Then

                    ElseIf j = 3 Then

                    End If
                End If

            Next j

            'Return the messages in the internal validate because there are no additional messages
            Return arcMessages
        Catch
            ' Any exception during validation becomes one severity 2 error appended after the
            ' messages already gathered, and those messages are still returned.
            arcMessages.AddError(2, "ETGWGPAreaCommon_ErrorMessageValidate" & Err.Description & ".")
            Return arcMessages
        End Try
    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim iAzimuth, iVertices As Double
        Dim pInGeoDataset As IGeoDataset
        Dim pSpatialReference As ISpatialReference
        Dim pInputFC As IFeatureClass = Nothing
        Dim pTargetTIN As ITin = Nothing
        Dim pTINLayer As ITinLayer
        Dim pOutTinData As IFeatureClass

        Dim pGPParam As IGPParameter

        pSpatialReference = Nothing
        Dim sTinDataName As String = String.Empty

        ' Records whether the status dialog has been opened, so the Catch closes it only after it
        ' was actually shown.
        Dim bProgressOpen As Boolean = False
        Try
            Dim oParams As IArray = paramvalues
            ' Get the inputTin
            pGPParam = CType(oParams.Element(0), IGPParameter)
            oData = pGPParam.Value

            If TypeOf oData Is IGPVariable Then oData = pGPUtilities.UnpackGPValue(oData)

            ' Two input forms are handled: a TIN dataset opened by value, or a TIN layer decoded
            ' to reach its dataset. Both give the TIN folder and its spatial reference.
            If oData.DataType.Name = "ETGPESRITinConvertion_InputTIN" Then
                If (pGPUtilities.Exists(oData)) Then
                    Dim dataSet As IDataset = pGPUtilities.OpenDataset(oData)
                    pTargetTIN = CType(dataSet, ITin)
                    ' The TIN folder path is the workspace path joined with the browse name plus a
                    ' trailing separator; for example, workspace D:\work and browse name tin1 give
                    ' D:\work\tin1\.
                    sTinDataName = IO.Path.Combine(dataSet.Workspace.PathName, dataSet.BrowseName) & IO.Path.DirectorySeparatorChar
                    pInGeoDataset = CType(pTargetTIN, IGeoDataset)
                    pSpatialReference = pInGeoDataset.SpatialReference
                End If
            ElseIf oData.DataType.Name = "TinLayerType" Then
                Dim pTINLayerTemp As ITinLayer = CType(pGPUtilities.DecodeLayer(oData), ITinLayer)
                Dim dataSet As IDataset = CType(pTINLayerTemp.Dataset, IDataset)
                pTargetTIN = pTINLayerTemp.Dataset
                sTinDataName = IO.Path.Combine(dataSet.Workspace.PathName, dataSet.BrowseName) & IO.Path.DirectorySeparatorChar
                pInGeoDataset = CType(pTargetTIN, IGeoDataset)
                pSpatialReference = pInGeoDataset.SpatialReference
            Else
                ' An unrecognised input only adds an error. Execution goes on with an empty TIN
                ' path and no spatial reference.
                message.AddError(2, pGPParam.Name + "ETGWGPAreaCommon_FmMessage_ONLYTIN")
            End If

            ' Get the OutData
            pGPParam = CType(oParams.Element(1), IGPParameter)
            oData = pGPParam.Value
            If TypeOf oData Is IGPVariable Then oData = pGPUtilities.UnpackGPValue(oData)
            Dim sOutData As String = oData.GetAsText
            ' The environment manager is cast to the geoprocessor settings to read the
            ' OverwriteOutput flag.
            Dim pGPSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' Existing output is deleted only when the environment allows overwriting, with a
            ' warning logged first. Otherwise an error is added and execution stops.
            Dim pOutVal As IGPValue = Nothing
            If pGPUtilities.Exists(oData) Then ' -> check it's existence
                If pGPSettings.OverwriteOutput = True Then
                    ' Here the existing output is only remembered. It is deleted later, after the
                    ' key checks, so a failed check leaves the existing data in place.
                    pOutVal = oData
                Else
                    message.AddError(2, sOutData + "ETGWGPAreaCommon_FmMessage_HasBeenExists")
                    Exit Sub
                End If
            End If
            'Get the AZIMUTH param
            pGPParam = CType(oParams.Element(2), IGPParameter)
            oData = pGPParam.Value
            If TypeOf oData Is IGPVariable Then oData = pGPUtilities.UnpackGPValue(oData)
            ' An empty value gives the default 315; a value of 10 is read from its text as 10.0.
            If Not oData.IsEmpty Then
                If IsNumeric(CType(oData.GetAsText, Double)) Then
                    iAzimuth = CType(oData.GetAsText, Double)
                Else
                    iAzimuth = 315
                End If
            Else
                iAzimuth = 315
            End If

            pGPParam = CType(oParams.Element(3), IGPParameter)
            oData = pGPParam.Value
            If TypeOf oData Is IGPVariable Then oData = pGPUtilities.UnpackGPValue(oData)
            ' Same handling as the previous parameter, with a default of 45 when the value is
            ' empty.
            If Not oData.IsEmpty Then
                If IsNumeric(CType(oData.GetAsText, Double)) Then
                    iVertices = CType(oData.GetAsText, Double)
                Else
                    iVertices = 45
                End If
            Else
                iVertices = 45
            End If
            '
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.CustomMessageBox("ETGWGPAreaCommon_FmMessage_CanNotFindKey")
                Exit Sub
            End If
            '========================================================================================================================   
            If KeyTable.IsValidProduct(KeyTable.GetProductKey()) = False Then
                NativeMethods.CustomMessageBox("ETGWGPAreaCommon_FmMessage_CanNotFindKey")
                Exit Sub
            End If

            ' Existing output is deleted only after every check above has passed. A warning is
            ' logged first so the log shows the overwrite.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sOutData + "ETGWGPAreaCommon_FmMessage_AlreadyExist")
                pGPUtilities.Delete(pOutVal)
            End If

            '=============================================Kiem tra License ==============================================================

            Dim sPath As String = String.Empty
            Dim sName As String = String.Empty
            Dim sClassType As String = "ETPolygon"


            sName = "LORBEVANEsriTINToPolygonZName"

            Dim bChecked = True
            ' Opens the progress status with the polygon class type and tool name. The flag set
            ' just after tells the Catch to close it if a later step fails.
            DialogHelper.ShowStatus(sClassType, sName, bChecked)
            bProgressOpen = True


            ' CreateTinToPoly3D receives the TIN folder, spatial reference, output path and both
            ' numeric settings. It returns Nothing when no feature class was created.
            pOutTinData = AppPaths.CreateTinToPoly3D(sTinDataName, pSpatialReference, sOutData, iAzimuth, iVertices, sPath)
            If pOutTinData Is Nothing Then
                ' On failure, an error carrying the tool name and sPath is added, the status
                ' dialog is updated and then closed before leaving.
                Call message.AddError(2, "LORBEVANEsriTINToPolygonZName_FmMessage_CantCreate" & sName & sPath)
                DialogHelper.ShowStatus("ETMultipatch", sName, True)
                DialogHelper.ShowStatus("ETGWTinArcType_ResultsMulti", "", False)
                Exit Sub
            End If

            Dim sSubTypeCode = "ETGWTinArcType_Results"
            ' On success, the results status is shown with the tool name, then the multi-result
            ' status is closed.
            Call DialogHelper.ShowStatus(sSubTypeCode, sName, True)
            sSubTypeCode = "ETGWTinArcType_ResultsMulti"

            Call DialogHelper.ShowStatus(sSubTypeCode, "", False)
        Catch
            ' Any exception is reported as one severity 2 error with its description. The status
            ' dialog is closed only if it had been opened.
            message.AddError(2, "ETGWGPTopoGr_ErrorMessageProcessing" & Err.Description)
            If bProgressOpen Then DialogHelper.ShowStatus("ETGWTinArcType_ResultsMulti", "", False)
        End Try
    End Sub
End Class
End Namespace
