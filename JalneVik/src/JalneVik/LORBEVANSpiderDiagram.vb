' Defines a geoprocessing tool with five parameters: a point feature layer, a second feature
' layer, an output feature class, an optional non-negative distance and an optional spatial
' reference. ParameterInfo fixes the order of these parameters, and Validate and Execute both read
' the values by position, so all three must change together. Validate checks the inputs and writes
' a polyline output schema back into the output parameter. That schema is the first input's fields
' plus three added fields. Execute decodes the values, settles overwrite and spatial reference,
' and runs the licence checks. It then hands the work to BufferBuilder.ETSpiderDiagramGP while
' DialogHelper shows progress messages.
#Region "Imports"
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

#End Region
Namespace JalneVik
''' <summary>
''' Serves the geoprocessing framework through IGPFunction and answers the background-run query
''' through IGPToolBackground.
''' </summary>
Public Class LORBEVANSpiderDiagram
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch holder for the parameter value being examined. Validate and Execute each overwrite
    ''' it once per parameter, so its content is only meaningful within the current step.
    ''' </summary>
    Private m_gvrValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached from ParameterInfo on the first Validate call. Execute does not
    ''' read this field; it declares a local of the same name instead.
    ''' </summary>
    Private m_pParamInfo As IArray
    ''' <summary>
    ''' Helper used for unpacking, decoding, existence checks, packing back and deleting parameter
    ''' values.
    ''' </summary>
    Private m_gpUtils As GPUtilities

#Region "Class Constructor"
    ''' <summary>
    ''' The helper is created here because both Validate and Execute use it straight away.
    ''' </summary>
    Sub New()
        m_gpUtils = New GPUtilities
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter discards the value, so the answer always comes from
    ''' NativeMethods.CanRunInBackground.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            CanRunInBackground = NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = ResourceLoader.GetResourceString(18028)
        End Get
    End Property
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim FN As ESRI.ArcGIS.esriSystem.IName = CType(NameFactory.GetDispNameByRes(41), ESRI.ArcGIS.esriSystem.IName)
            FullName = FN
        End Get
    End Property
    Private ReadOnly Property GetHelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed help topic id, handed to the framework together with HelpFile.
            GetHelpContext = 1121
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The path is the application directory with a resource-provided name appended; no
            ' separator is inserted between them here.
            HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetResourceString(127195)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = ResourceLoader.GetResourceString(156691)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = ResourceLoader.GetResourceString(3281)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing gives the tool no custom dialog class.
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.CheckLicense.
        Dim blReturn As Boolean = KeyTable.CheckLicense()
        Return blReturn
    End Function
    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Builds a fresh array on every read, in the positional order that Validate and
            ' Execute rely on. The order is: 0 point input layer, 1 second input layer, 2 output
            ' feature class, 3 optional double, 4 optional spatial reference. If any step throws,
            ' the property yields Nothing, and Validate then fails and reports the problem through
            ' its own catch.
            Try
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array()

                Dim ipPointFeatureDom As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                Dim ipPointLayerParameter As IGPParameterEdit = New GPParameter
                ' This domain limits the first parameter to point feature classes. The second
                ' parameter gets no domain, so it accepts any geometry type.
                ipPointFeatureDom = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                ipPointFeatureDom.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                ipPointLayerParameter.DataType = New GPFeatureLayerType
                ipPointLayerParameter.Domain = ipPointFeatureDom
                ipPointLayerParameter.Value = New GPFeatureLayer 'Default Value
                ipPointLayerParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ipPointLayerParameter.DisplayName = ResourceLoader.GetResourceString(156736)
                ipPointLayerParameter.Name = ResourceLoader.GetResourceString(156767)

                ipPointLayerParameter.Enabled = True
                ipPointLayerParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(ipPointLayerParameter)

                ' Reusing one variable works because each parameter object is already added to the
                ' array before the next is created.
                ipPointLayerParameter = New GPParameter
                ipPointLayerParameter.DataType = New GPFeatureLayerType
                ipPointLayerParameter.Value = New GPFeatureLayer 'Default Value
                ipPointLayerParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ipPointLayerParameter.DisplayName = ResourceLoader.GetResourceString(156798)
                ipPointLayerParameter.Enabled = True
                ipPointLayerParameter.Name = ResourceLoader.GetResourceString(156837)
                ipPointLayerParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(ipPointLayerParameter)

                ipPointLayerParameter = New GPParameter

                ' For the output parameter, Validate fills in the schema. Execute deletes an
                ' existing dataset at this location only when overwrite output is on.
                ipPointLayerParameter.DataType = New DEFeatureClassType
                ipPointLayerParameter.Value = New DEFeatureClass 'Default Value
                ipPointLayerParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                ipPointLayerParameter.DisplayName = ResourceLoader.GetResourceString(154003)

                ipPointLayerParameter.Enabled = True
                ipPointLayerParameter.Name = ResourceLoader.GetResourceString(154044)
                ipPointLayerParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(ipPointLayerParameter)

                ipPointLayerParameter = New GPParameter

                ' For the optional distance, Validate rejects negatives and Execute treats empty
                ' or non-numeric text as 0.
                ipPointLayerParameter.DataType = New GPDoubleType
                ipPointLayerParameter.Value = New GPDouble 'Default Value
                ipPointLayerParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ipPointLayerParameter.DisplayName = ResourceLoader.GetResourceString(153215)

                ipPointLayerParameter.Enabled = True
                ipPointLayerParameter.Name = ResourceLoader.GetResourceString(153246)
                ipPointLayerParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(ipPointLayerParameter)

                ipPointLayerParameter = New GPParameter

                ' The optional spatial reference is compared with the first input's: Validate
                ' warns on a difference, and Execute replaces a differing one.
                ipPointLayerParameter.DataType = New GPSpatialReferenceType
                ipPointLayerParameter.Value = New GPSpatialReference 'Default Value
                ipPointLayerParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ipPointLayerParameter.DisplayName = ResourceLoader.GetResourceString(156876)
                ipPointLayerParameter.Enabled = True
                ipPointLayerParameter.Name = ResourceLoader.GetResourceString(156925)
                ipPointLayerParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(ipPointLayerParameter)
                ParameterInfo = parameters
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Runs the framework's standard checks first, then layers per-parameter rules on the resulting
    ''' messages. Those messages are indexed by parameter position, so ReplaceError and
    ''' ReplaceWarning target the right parameter. Any exception is turned into one error carrying
    ''' Err.Description and is not rethrown.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iParameterLoop As Integer
        Dim ipFC2 As IFeatureClass = Nothing
        Dim ipFC1 As IFeatureClass = Nothing
        Dim ipGPMessages As IGPMessages = New GPMessages
        Try
            ' Runs before anything else; if it throws, the catch turns it into a validation error.
            NativeMethods.CheckExtension()
            ' Cached once, so later validation passes reuse the same definitions.
            If m_pParamInfo Is Nothing Then m_pParamInfo = ParameterInfo
            ipGPMessages = m_gpUtils.InternalValidate(m_pParamInfo, paramvalues, updateValues, True, envMgr)
            For iParameterLoop = 0 To m_pParamInfo.Count - 1
                Dim Parameter As IGPParameter = m_pParamInfo.Element(iParameterLoop)
                Dim gvarValue As IGPParameter = paramvalues.Element(iParameterLoop)
                ' Values are unpacked from any variable so the checks below see the underlying
                ' data.
                m_gvrValue = m_gpUtils.UnpackGPValue(gvarValue)

                Dim ipGPMessage As IGPMessage = ipGPMessages.GetMessage(iParameterLoop)
                ' Empty values skip all of the custom checks below.
                If Not m_gvrValue.IsEmpty Then
                    If iParameterLoop = 0 Then
                        ' The first input is decoded only when its data exists; otherwise ipFC1
                        ' stays Nothing and the later comparisons against it are skipped.
                        If m_gpUtils.Exists(m_gvrValue) Then
                            Dim sFClassValue As String = m_gvrValue.GetAsText
                            If sFClassValue.Contains(ResourceLoader.GetResourceString(53818)) Then sFClassValue = PathNormalizer.ReadCompleteML(sFClassValue)

                            m_gpUtils.DecodeFeatureLayer(m_gvrValue, ipFC1, Nothing)
                        End If
                    ElseIf iParameterLoop = 1 Then
                        If m_gpUtils.Exists(m_gvrValue) Then
                            Dim sFClassValue As String = m_gvrValue.GetAsText
                            If sFClassValue.Contains(ResourceLoader.GetResourceString(53818)) Then sFClassValue = PathNormalizer.ReadCompleteML(sFClassValue)
                            m_gpUtils.DecodeFeatureLayer(m_gvrValue, ipFC2, Nothing)

                            ' Both inputs must share a spatial reference, and a mismatch puts an
                            ' error on this parameter. This relies on parameter 0 having been
                            ' decoded on the earlier loop pass.
                            If Not ipFC1 Is Nothing Then
                                Dim ipGDS As IGeoDataset = ipFC1
                                Dim ipSpatRef As ISpatialReference = ipGDS.SpatialReference
                                ipGDS = ipFC2
                                Dim ipSpatRef2 As ISpatialReference = ipGDS.SpatialReference

                                If Not NativeMethods.CompareSpatialReferences(ipSpatRef, ipSpatRef2) Then
                                    ipGPMessages.ReplaceError(iParameterLoop, 2, ResourceLoader.GetResourceString(156974))
                                End If
                            End If
                        End If
                    ElseIf iParameterLoop = 2 Then
                        Dim sOutputValue As String = m_gvrValue.GetAsText
                        If sOutputValue.Contains(ResourceLoader.GetResourceString(53818)) Then sOutputValue = PathNormalizer.ReadCompleteML(sOutputValue)
                        ' An empty shape type means no schema is written, and the output parameter
                        ' keeps its current value.
                        Dim sShapeType As String = FieldHelper.GetOutputShapeType(sOutputValue)
                        If Not sShapeType = String.Empty Then
                            Dim gvrInputValue As IGPParameter = paramvalues.Element(0)
                            Dim ipGPValue As IGPValue = m_gpUtils.UnpackGPValue(gvrInputValue)

                            Dim m_ipDETable As IDETable = Nothing

                            ' The schema starts from the first input's table. If that cannot be
                            ' decoded, the loop ends and parameters 3 and 4 are not checked on
                            ' this pass.
                            m_ipDETable = m_gpUtils.DecodeDETable(ipGPValue)
                            If (m_ipDETable Is Nothing) Then
                                Exit For
                            End If

                            Dim ipDEFClass As IDEFeatureClass = m_ipDETable
                            Dim ipFields2 As IFieldsEdit = DirectCast(m_ipDETable.Fields, IFieldsEdit)
                            ' The field collection is cloned so that the additions below do not
                            ' touch the input's own fields.
                            Dim ipClone As IClone = ipFields2
                            Dim ipFieldsEdit As IFieldsEdit = DirectCast(ipClone.Clone(), IFieldsEdit)
                            Dim ipReturnFields As IFields = Nothing
                            ' One shape type gets the point-table field setup. Two others get the
                            ' other setup after a one-to-one relation check. Any other shape type
                            ' is an error, and each error exit here also ends the loop, skipping
                            ' the remaining parameters.
                            If sShapeType = ResourceLoader.GetResourceString(62093) Then
                                ipReturnFields = FieldHelper.ETSetUpOutputTablePntFields(ipFieldsEdit, Nothing)
                            ElseIf sShapeType = ResourceLoader.GetResourceString(66182) Or sShapeType = ResourceLoader.GetResourceString(62112) Then
                                Dim blnIsOneToOne As Boolean = True
                                ' A non-one-to-one relation is rejected only when the check itself
                                ' returns True; otherwise the default True is kept and setup
                                ' continues.
                                If FieldHelper.ETCheckOneToOneRelationType(sOutputValue, blnIsOneToOne) Then
                                    If Not blnIsOneToOne Then
                                        ipGPMessages.ReplaceError(iParameterLoop, 2, _
                                        Parameter.DisplayName & ResourceLoader.GetResourceString(155214))
                                        Exit For
                                    End If
                                End If
                                ipReturnFields = FieldHelper.ETSetUpOutputTableStrAFields(ipFieldsEdit)
                            Else
                                ipGPMessages.ReplaceError(iParameterLoop, 2, _
                                          Parameter.DisplayName & ResourceLoader.GetResourceString(155366))
                                Exit For
                            End If

                            ' If the setup helper returns Nothing, the cloned fields are used as
                            ' they are.
                            If Not ipReturnFields Is Nothing Then
                                ipFieldsEdit = DirectCast(ipReturnFields, IFieldsEdit)
                            End If

                            ' Each of the three fields (two integer, one double) is added only
                            ' when absent, so repeated validation passes do not add duplicates.
                            Dim lFldndx As Long = ipFieldsEdit.FindField(ResourceLoader.GetResourceString(96108))
                            If lFldndx = -1 Then
                                Dim fld As IField
                                Dim FldEdit As IFieldEdit

                                fld = New ESRI.ArcGIS.Geodatabase.Field
                                FldEdit = DirectCast(fld, IFieldEdit)
                                FldEdit.Name = ResourceLoader.GetResourceString(96108)
                                FldEdit.Type = esriFieldType.esriFieldTypeInteger
                                ipFieldsEdit.AddField(fld)
                            End If
                            lFldndx = ipFieldsEdit.FindField(ResourceLoader.GetResourceString(96127))
                            If lFldndx = -1 Then
                                Dim fld As IField
                                Dim FldEdit As IFieldEdit

                                fld = New ESRI.ArcGIS.Geodatabase.Field
                                FldEdit = DirectCast(fld, IFieldEdit)
                                FldEdit.Name = ResourceLoader.GetResourceString(96127)
                                FldEdit.Type = esriFieldType.esriFieldTypeInteger
                                ipFieldsEdit.AddField(fld)
                            End If
                            lFldndx = ipFieldsEdit.FindField(ResourceLoader.GetResourceString(64635))
                            If lFldndx = -1 Then
                                Dim fld As IField
                                Dim FldEdit As IFieldEdit

                                fld = New ESRI.ArcGIS.Geodatabase.Field
                                FldEdit = DirectCast(fld, IFieldEdit)
                                FldEdit.Name = ResourceLoader.GetResourceString(64635)
                                FldEdit.Type = esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(fld)
                            End If
                            ' The output value is cloned, set to polyline and given the new
                            ' fields. It is then packed back into paramvalues, so the framework
                            ' sees the planned schema without the original value object being
                            ' edited in place.
                            ipClone = m_gvrValue
                            Dim ipGVDEFClass As IGPValue
                            ipGVDEFClass = ipClone.Clone()
                            Dim ipDEFC As IDEFeatureClass = ipGVDEFClass
                            ipDEFC.ShapeType = esriGeometryType.esriGeometryPolyline
                            m_ipDETable = ipDEFC
                            m_ipDETable.Fields = ipFieldsEdit

                            ipGVDEFClass = m_ipDETable
                            m_gpUtils.PackGPValue(ipGVDEFClass, gvarValue)
                        End If
                    ElseIf iParameterLoop = 3 Then
                        ' Non-numeric text passes this check; only a parsed value below zero is an
                        ' error. For example, "-5" errors while "0" and "5" pass.
                        If IsNumeric(m_gvrValue.GetAsText) Then
                            If CDbl(m_gvrValue.GetAsText) < 0 Then
                                ipGPMessages.ReplaceError(iParameterLoop, 2, Parameter.DisplayName & ResourceLoader.GetResourceString(153445))
                            End If
                        End If
                    ElseIf iParameterLoop = 4 Then
                        ' Unpacks once more if the value is still a variable, so the cast below
                        ' gets a spatial reference value.
                        If TypeOf m_gvrValue Is IGPVariable Then
                            m_gvrValue = m_gpUtils.UnpackGPValue(m_gvrValue)
                        End If
                        Dim ipGPSpatialRef As IGPSpatialReference = m_gvrValue
                        Dim ipSpatialRef As ISpatialReference = ipGPSpatialRef.SpatialReference
                        If Not ipFC1 Is Nothing Then
                            Dim ipGDS As IGeoDataset = ipFC1
                            Dim ipSpatialRef2 As ISpatialReference = ipGDS.SpatialReference
                            ' A differing reference only warns here; Execute likewise replaces it
                            ' with the first input's reference. The warning is placed on position
                            ' 4.
                            If Not NativeMethods.CompareSpatialReferences(ipSpatialRef2, ipSpatialRef) Then
                                ipGPMessages.ReplaceWarning(4, ResourceLoader.GetResourceString(157146))
                            End If
                        End If
                    End If
                End If
            Next iParameterLoop
            Validate = ipGPMessages

        Catch
            ' Any exception during validation, including a missing parameter list, ends up as this
            ' single error.
            ipGPMessages.AddError(2, ResourceLoader.GetResourceString(153516) & Err.Description & ResourceLoader.GetResourceString(153523))
            Validate = ipGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the five values by position, checks overwrite, and resolves the distance and spatial
    ''' reference. It then runs the licence checks, and only after that deletes any old output and
    ''' calls the builder. Every early exit before that point leaves an existing output untouched.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim dMaxDistance As Double
        Dim ipSpatialReference As ISpatialReference
        Dim ipFeatureClass As IFeatureClass = Nothing
        Dim ipInputFeatureClass As IFeatureClass = Nothing

        ipSpatialReference = Nothing
        Dim bMsgsOpen As Boolean = False
        Try
            ' From here on, a local m_pParamInfo holds this run's values. They are read by
            ' position 0 to 4 in the order ParameterInfo declares.
            Dim m_pParamInfo As IArray = paramvalues
            Dim gvrParam As IGPParameter = m_pParamInfo.Element(0)
            m_gvrValue = gvrParam.Value
            ' Unpack the input feature layer parameter
            If (TypeOf m_gvrValue Is IGPVariable) Then
                m_gvrValue = m_gpUtils.UnpackGPValue(m_gvrValue)
            End If
            ' Parameter 0, the point layer, becomes ipFeatureClass and parameter 1 becomes
            ' ipInputFeatureClass. The builder receives them in the reverse order.
            m_gpUtils.DecodeFeatureLayer(m_gvrValue, ipFeatureClass, Nothing)

            gvrParam = m_pParamInfo.Element(1)
            m_gvrValue = gvrParam.Value
            ' Unpack the input feature layer parameter
            If (TypeOf m_gvrValue Is IGPVariable) Then
                m_gvrValue = m_gpUtils.UnpackGPValue(m_gvrValue)
            End If
            m_gpUtils.DecodeFeatureLayer(m_gvrValue, ipInputFeatureClass, Nothing)

            gvrParam = m_pParamInfo.Element(2)
            m_gvrValue = gvrParam.Value
            If (TypeOf m_gvrValue Is IGPVariable) Then
                m_gvrValue = m_gpUtils.UnpackGPValue(m_gvrValue)
            End If
            Dim sTableLoc As String = m_gvrValue.GetAsText
            Dim pGPSettings As IGeoProcessorSettings = envMgr
            ' If the table already exists and overwrite flag is set to true then delete the table then proceed 
            ' Or else return the error message.
            ' The table is deleted once the checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            ' With overwrite on, the existing output is only remembered here and is deleted after
            ' the licence checks pass. With overwrite off, the run ends with an error.
            If (m_gpUtils.Exists(m_gvrValue)) Then
                If (pGPSettings.OverwriteOutput = True) Then
                    pOutVal = m_gvrValue
                Else
                    message.AddError(2, (sTableLoc & ResourceLoader.GetResourceString(153605)))
                    Exit Sub
                End If
            End If

            gvrParam = m_pParamInfo.Element(3)
            m_gvrValue = gvrParam.Value
            If (TypeOf m_gvrValue Is IGPVariable) Then
                m_gvrValue = m_gpUtils.UnpackGPValue(m_gvrValue)
            End If

            ' An empty optional distance is non-numeric, so it becomes 0. For example, "" gives 0
            ' and "250" gives 250.
            If Not IsNumeric(m_gvrValue.GetAsText) Then
                dMaxDistance = 0
            Else
                dMaxDistance = CDbl(m_gvrValue.GetAsText)
            End If

            gvrParam = m_pParamInfo.Element(4)
            m_gvrValue = gvrParam.Value

            If (TypeOf m_gvrValue Is IGPVariable) Then
                m_gvrValue = m_gpUtils.UnpackGPValue(m_gvrValue)
            End If
            ' The first input's spatial reference is read unconditionally as the fallback. A
            ' missing first input fails here, and the catch reports it.
            Dim ipGeodataset As IGeoDataset = ipFeatureClass
            Dim ipInSpatialref As ISpatialReference = ipGeodataset.SpatialReference

            ' The chosen reference always matches the first input's under
            ' CompareSpatialReferences. A matching given reference is kept, a differing one is
            ' replaced with a warning, and an empty one is replaced silently.
            If Not m_gvrValue.IsEmpty Then
                Dim ipGPSpatRef As IGPSpatialReference = m_gvrValue
                ipSpatialReference = ipGPSpatRef.SpatialReference
                If Not NativeMethods.CompareSpatialReferences(ipInSpatialref, ipSpatialReference) Then
                    message.AddWarning(ResourceLoader.GetResourceString(157404))
                    ipSpatialReference = ipInSpatialref
                End If
            Else
                ipSpatialReference = ipInSpatialref
            End If

            Dim pblnChk As Boolean
            ' The run stops with an extension error unless this weighted sum of
            ' LookupTables.Offsets entries equals 10.
            If Not ((2 * LookupTables.Offsets(5)) + (LookupTables.Offsets(2)) + (LookupTables.Offsets(9))) = 10 Then
                pblnChk = NativeMethods.CheckAndIssueExtensionError(ResourceLoader.GetResourceString(148))
                Exit Sub

            End If

            ' A failed OEM key check stops the run through the same extension error call.
            If Not KeyTable.CheckOEMLicense(KeyTable.GetOEMKeyStatus()) Then
                Dim pblnChkGP As Boolean = NativeMethods.CheckAndIssueExtensionError(ResourceLoader.GetResourceString(148))
                Exit Sub
            End If
            ' The old output is removed only now, after all checks have passed, with a warning
            ' naming its location.
            If pOutVal IsNot Nothing Then
                message.AddWarning((sTableLoc & ResourceLoader.GetResourceString(153542)))
                m_gpUtils.Delete(pOutVal)
            End If
            Dim strForm As String = ResourceLoader.GetResourceString(155425)
            Dim strTitle As String = DisplayName
            ' Sends the opening progress message. bMsgsOpen records this so the catch sends a
            ' closing message only when one was opened.
            Call DialogHelper.SendETransformerMsgs(ResourceLoader.GetResourceString(155480), strTitle, True)
            bMsgsOpen = True
            Dim outFeatureClass As IFeatureClass = BufferBuilder.ETSpiderDiagramGP(ipInputFeatureClass, ipFeatureClass, _
                 sTableLoc, dMaxDistance, ipSpatialReference)

            ' A Nothing result counts as failure: an error naming the tool title is added, then a
            ' failure message and the same closing message used on success.
            If outFeatureClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetResourceString(153836) & strTitle & strForm)
                Call DialogHelper.SendETransformerMsgs(ResourceLoader.GetResourceString(54021), strTitle, True)
                Call DialogHelper.SendETransformerMsgs(ResourceLoader.GetResourceString(54036), "", False)
                Exit Sub
            End If
            Call DialogHelper.SendETransformerMsgs(ResourceLoader.GetResourceString(54127), strTitle, True)
            Call DialogHelper.SendETransformerMsgs(ResourceLoader.GetResourceString(54036), "", False)

        Catch ex As Exception
            ' The closing message is sent here only if the opening one went out, matching the
            ' normal exit paths.
            message.AddError(2, ResourceLoader.GetResourceString(157652) & Err.Description)
            If bMsgsOpen Then Call DialogHelper.SendETransformerMsgs(ResourceLoader.GetResourceString(54036), "", False)
        End Try
    End Sub

#End Region
End Class
End Namespace
