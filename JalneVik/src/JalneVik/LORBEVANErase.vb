' Implements an ArcGIS geoprocessing function that takes an input feature layer, a polygon-only
' layer, an output feature class and a distance, and builds its output through
' FeatureMerger.EraseFeatures. ParameterInfo declares the four parameters in a fixed order (0
' input layer, 1 polygon layer, 2 output, 3 distance), and Validate and Execute both read them by
' those positions. Validate runs the standard internal validation, then fills a default distance
' from the input layer, compares the spatial references of the two inputs and rebuilds the output
' schema. Execute decodes the same parameters, handles an existing output and the license gates,
' then runs the operation while reporting progress through DialogHelper.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

Namespace JalneVik
Public Class LORBEVANErase
    Implements IGPFunction
    Implements IGPToolBackground
    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each loop step or parameter read overwrites
    ''' it, so it only holds the parameter currently being handled.
    ''' </summary>
    Private m_gpValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call so ParameterInfo is built only once
    ''' per instance.
    ''' </summary>
    Private m_paramInfos As IArray
    Private m_gpUtils As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Whether the tool may run in the background comes from NativeMethods on each read; an
    ''' assigned value is discarded.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsGeoprocessingInBackgroundEnabled()
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(12236)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.GetToolName(13), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1046
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(176839)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2470)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The license state reported to the framework is KeyTable.IsAvailable; Validate and
        ' Execute do their own license checks as well.
        Return KeyTable.IsAvailable()
    End Function
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' Parameters are added in the order that Validate and Execute index into, so
                ' inserting or reordering one here shifts every Element(n) lookup in both methods.
                Dim paramArr As IArray = New ArrayClass

                'Create input feature class layer parameter 
                Dim pInputFeatLayerParam As IGPParameterEdit = New GPParameterClass
                'Create a feature class recordset type object
                pInputFeatLayerParam.DataType = New GPFeatureLayerType
                ' The first input layer has no geometry domain, so any feature layer is accepted;
                ' only the second is limited to polygons.
                pInputFeatLayerParam.Value = New GPFeatureLayer
                pInputFeatLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInputFeatLayerParam.DisplayName = ResourceLoader.GetString(153949)
                pInputFeatLayerParam.Name = ResourceLoader.GetString(153976)
                pInputFeatLayerParam.Enabled = True
                pInputFeatLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pInputFeatLayerParam)

                pInputFeatLayerParam = New GPParameterClass
                ' The domain limits the second input to polygon feature classes, and the framework
                ' rejects other geometry types during internal validation.
                Dim pInputFLDomain1 As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                pInputFLDomain1.AddType(esriGeometryType.esriGeometryPolygon)
                pInputFeatLayerParam.DataType = New GPFeatureLayerType
                pInputFeatLayerParam.Domain = pInputFLDomain1
                pInputFeatLayerParam.Value = New GPFeatureLayer
                pInputFeatLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInputFeatLayerParam.DisplayName = ResourceLoader.GetString(175940)
                pInputFeatLayerParam.Enabled = True
                pInputFeatLayerParam.Name = ResourceLoader.GetString(176868)
                pInputFeatLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pInputFeatLayerParam)

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '''''''''''''''''''''''''''''''''Create output parameter feature'''''''''''''''''''''
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim pOutFeatClassParam As IGPParameterEdit = New GPParameterClass
                ' Output is a data-element feature class; Validate later replaces its Fields and
                ' ShapeType so the framework sees the planned schema before Execute runs.
                pOutFeatClassParam.DataType = New DEFeatureClassType
                pOutFeatClassParam.Value = New DEFeatureClass
                pOutFeatClassParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutFeatClassParam.DisplayName = ResourceLoader.GetString(154003)
                pOutFeatClassParam.Name = ResourceLoader.GetString(154044)
                pOutFeatClassParam.Enabled = True
                pOutFeatClassParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pOutFeatClassParam)

                pOutFeatClassParam = New GPParameterClass
                ' Distance parameter (index 3), reusing the output variable name; it is required
                ' but gets a default from Validate when the user has not changed it.
                pOutFeatClassParam.DataType = New GPDoubleType
                pOutFeatClassParam.Value = New GPDouble
                pOutFeatClassParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pOutFeatClassParam.DisplayName = ResourceLoader.GetString(175764)
                pOutFeatClassParam.Enabled = True
                pOutFeatClassParam.Name = ResourceLoader.GetString(175795)
                pOutFeatClassParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pOutFeatClassParam)

                Return paramArr
            Catch
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        ' sFLYDist and pFC are filled while handling index 0 and read at indexes 1 and 3; this
        ' works because the loop visits parameters in ascending order.
        Dim sFLYDist As Double, pGPParam As IGPParameter, pFC As IFeatureClass = Nothing, pFC1 As IFeatureClass = Nothing
        Dim pMsg As IGPMessage, pOutGPParam As IGPParameter, i As Integer
        Dim returnMessages As IGPMessages = New GPMessagesClass
        Try
            ' A failed license check throws and lands in the Catch below, which reports it as an
            ' error message.
            NativeMethods.CheckLicense()
            If m_paramInfos Is Nothing Then m_paramInfos = Me.ParameterInfo
            ' Standard validation runs first; the checks below then replace individual messages by
            ' parameter index instead of adding new ones.
            returnMessages = m_gpUtils.InternalValidate(m_paramInfos, paramvalues, updateValues, True, envMgr)
            For i = 0 To m_paramInfos.Count - 1
                pGPParam = m_paramInfos.Element(i)
                pOutGPParam = paramvalues.Element(i)
                m_gpValue = m_gpUtils.UnpackGPValue(pOutGPParam)
                pMsg = returnMessages.GetMessage(i)
                ' Empty parameters are skipped entirely; if index 0 is empty, sFLYDist stays 0 and
                ' pFC stays Nothing, which turns off the later distance warnings and the spatial
                ' reference comparison.
                If Not m_gpValue.IsEmpty Then
                    If i = 0 Then
                        'Input Feature Layer
                        If m_gpUtils.Exists(m_gpValue) Then
                            Dim strOutput As String = m_gpValue.GetAsText
                            If strOutput.Contains(ResourceLoader.GetString(53818)) Then
                                strOutput = PathNormalizer.ExtractLayerFromGPTableString(strOutput)
                            End If
                            m_gpUtils.DecodeFeatureLayer(m_gpValue, pFC, Nothing)
                            ' The distance computed from the input layer serves both as the
                            ' suggested default for parameter 3 and as the reference for the range
                            ' warnings at index 3.
                            sFLYDist = NativeMethods.FindMinYDistanceP(pFC)
                            Dim pParam As IGPParameter = paramvalues.Element(3)
                            ' The default is written only while the user has not changed the
                            ' distance, so a value they typed is never overwritten on later
                            ' validations.
                            If Not pParam.Altered Then
                                Dim pGPValue As IGPValue = m_gpUtils.UnpackGPValue(pParam)
                                ' The distance is formatted with a resource-held format string,
                                ' then packed back into the parameter.
                                Dim psMsg As IGPMessage = pGPValue.SetAsText(sFLYDist.ToString(ResourceLoader.GetString(176148)))
                                m_gpUtils.PackGPValue(pGPValue, pParam)
                                ' Internal validation is run again so the returned messages
                                ' reflect the newly filled distance rather than the empty value
                                ' seen earlier.
                                returnMessages = m_gpUtils.InternalValidate(m_paramInfos, paramvalues, updateValues, True, envMgr)
                            End If
                        End If
                    ElseIf i = 1 Then
                        'Second Input Feature Layer
                        If m_gpUtils.Exists(m_gpValue) Then
                            Dim strOutput As String = m_gpValue.GetAsText
                            If strOutput.Contains(ResourceLoader.GetString(53818)) Then
                                strOutput = PathNormalizer.ExtractLayerFromGPTableString(strOutput)
                            End If
                            m_gpUtils.DecodeFeatureLayer(m_gpValue, pFC1, Nothing)
                            'Make sure there's the same spatial reference
                            'between the required inputs.
                            If Not pFC Is Nothing Then
                                Dim pGeoDs As IGeoDataset = pFC
                                Dim pInSR As ISpatialReference = pGeoDs.SpatialReference
                                pGeoDs = pFC1
                                Dim pOutSR As ISpatialReference = pGeoDs.SpatialReference
                                If Not NativeMethods.CompareSpatialReferences(pInSR, pOutSR) Then
                                    ' Mismatched spatial references replace the second parameter's
                                    ' message with an error (code 2), which stops the tool from
                                    ' running.
                                    returnMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                End If
                            End If

                        End If
                    ElseIf i = 2 Then
                        'Feature Class
                        Dim strOutput As String = m_gpValue.GetAsText
                        If strOutput.Contains(ResourceLoader.GetString(53818)) Then
                            strOutput = PathNormalizer.ExtractLayerFromGPTableString(strOutput)
                        End If
                        ' The workspace kind derived from the output path selects how output
                        ' fields are built; an empty result skips the schema work, leaving the
                        ' output parameter as entered.
                        Dim strWorkspacePath As String = FieldHelper.GetWorkSpacePath(strOutput)
                        If strWorkspacePath <> String.Empty Then
                            'If the workspace path is a personal Geodatabase then
                            'check if the ouput was set to an accscending value.
                            Dim pGPV As IGPParameter, pGPUtlv As IGPValue, pDETable As IDETable
                            pGPV = paramvalues.Element(0)
                            pGPUtlv = m_gpUtils.UnpackGPValue(pGPV)
                            ' The output schema is derived from the first input's fields; if that
                            ' input cannot be decoded as a data-element table, validation ends
                            ' here and the distance checks at index 3 never run.
                            pDETable = m_gpUtils.DecodeDETable(pGPUtlv)
                            If pDETable Is Nothing Then Return returnMessages
                            Dim pDEFC As IDEFeatureClass = pDETable
                            Dim pFlds As IFields = pDETable.Fields, pObjClone As IClone = CType(pFlds, IClone)
                            ' Fields are cloned so the edits below never touch the input's own
                            ' schema.
                            Dim pClnFlds As IFieldsEdit = CType(pObjClone.Clone, IFields)
                            Dim pNewFlds As IFields = Nothing, pDEdit As IDataElement
                            Dim bSuccess As Boolean = True

                            ' Each recognized workspace string picks a field builder: one uses
                            ' CreatePGDBOutFields, two others first check the output name and then
                            ' use CreateAscendingOutFields, and any other workspace is reported as
                            ' an error on the output parameter.
                            If strWorkspacePath = ResourceLoader.GetString(62093) Then
                                pNewFlds = FieldHelper.CreatePGDBOutFields(CType(pClnFlds, IFields), Nothing)
                            ElseIf strWorkspacePath = ResourceLoader.GetString(66182) Or _
                                    strWorkspacePath = ResourceLoader.GetString(62112) Then
                                bSuccess = True
                                ' CheckOutputIsValid reports through bSuccess as well as its
                                ' return value; an error is raised only when both show failure.
                                If Not FieldHelper.CheckOutputIsValid(strOutput, bSuccess) Then
                                    If Not bSuccess Then
                                        returnMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155214))
                                        Return returnMessages
                                    End If
                                End If
                                pNewFlds = FieldHelper.CreateAscendingOutFields(CType(pClnFlds, IFields))
                            Else
                                returnMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155366))
                                Return returnMessages
                            End If
                            ' A builder returning Nothing leaves the plain cloned fields in place.
                            If pNewFlds IsNot Nothing Then pClnFlds = CType(pNewFlds, IFieldsEdit)
                            Dim idx As Long = pClnFlds.FindField(ResourceLoader.GetString(173282))
                            ' The integer field named by the resource is added only when FindField
                            ' returns -1, so repeated validation passes do not add it twice.
                            If idx = -1 Then
                                Dim pField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pField.Name_2 = ResourceLoader.GetString(173282)
                                pField.Type_2 = esriFieldType.esriFieldTypeInteger
                                pClnFlds.AddField(pField)
                            End If
                            ' The output value is cloned, given the input's shape type and the
                            ' prepared fields, then packed back, so tools chained after this one
                            ' see the expected schema.
                            pObjClone = CType(m_gpValue, IClone)
                            pDEdit = CType(pObjClone.Clone, IDataElement)
                            Dim pDEFCEdit As IDEFeatureClassEdit = pDEdit
                            pDEFCEdit.ShapeType = pDEFC.ShapeType
                            pDETable = pDEdit
                            pDETable.Fields = pClnFlds
                            'Re-pack the output
                            m_gpUtils.PackGPValue(CType(pDETable, IGPValue), pOutGPParam)
                        End If
                    ElseIf i = 3 Then
                        'Add reference code to the validate function.
                        If m_gpValue.GetAsText < 0 Then
                            returnMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(153445))
                        ElseIf m_gpValue.GetAsText = 0 Then
                            returnMessages.ReplaceWarning(i, ResourceLoader.GetString(176155))
                        Else
                            ' With a reference distance of 0.5, a value above 50000 gets the first
                            ' warning, below 0.005 the second, and above 500 (but not above 50000)
                            ' the third; the larger bound is tested first so only one warning
                            ' applies. A reference of 0 skips all three.
                            If m_gpValue.GetAsText > (sFLYDist * 100000) And sFLYDist <> 0 Then
                                returnMessages.ReplaceWarning(i, ResourceLoader.GetString(176282))
                            ElseIf m_gpValue.GetAsText < (sFLYDist / 100) And sFLYDist <> 0 Then
                                returnMessages.ReplaceWarning(i, ResourceLoader.GetString(176444))
                            ElseIf m_gpValue.GetAsText > (sFLYDist * 1000) And sFLYDist <> 0 Then
                                returnMessages.ReplaceWarning(i, ResourceLoader.GetString(176602))
                            End If
                        End If
                    End If
                End If
            Next i
            Return returnMessages
        Catch ex As Exception
            ' Any unexpected failure becomes one error carrying the exception description,
            ' returned together with any messages already gathered.
            returnMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return returnMessages
        End Try
    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        Dim sFLYDist As Double, pInFL As IFeatureClass = Nothing, pInPoly As IFeatureClass = Nothing
        Dim pGPParam As IGPParameter
        Dim strPath As String, bIsPath As Boolean
        Dim bProgressOpen As Boolean = False
        Try
            ' Execute reads every parameter from the values passed in by the framework, not from
            ' the definitions cached in Validate.
            Dim m_paramInfos As IArray = paramvalues
            'Open Layer
            pGPParam = paramvalues.Element(0)
            m_gpValue = pGPParam.Value
            ' Values coming from model variables are unpacked first so the decode calls receive
            ' the underlying layer or dataset value.
            If TypeOf m_gpValue Is IGPVariable Then m_gpValue = m_gpUtils.UnpackGPValue(m_gpValue)
            m_gpUtils.DecodeFeatureLayer(m_gpValue, pInFL, Nothing)
            pGPParam = paramvalues.Element(1)
            m_gpValue = pGPParam.Value
            If TypeOf m_gpValue Is IGPVariable Then m_gpValue = m_gpUtils.UnpackGPValue(m_gpValue)
            m_gpUtils.DecodeFeatureLayer(m_gpValue, pInPoly, Nothing)
            'Out FeatureClass
            pGPParam = paramvalues.Element(2)
            m_gpValue = pGPParam.Value
            If TypeOf m_gpValue Is IGPVariable Then m_gpValue = m_gpUtils.UnpackGPValue(m_gpValue)

            strPath = m_gpValue.GetAsText
            Dim pEnvMgr As IGeoProcessorSettings
            Dim sName As String
            pEnvMgr = envMgr
            ' An output that already exists is kept in pOutVal for deletion only when overwriting
            ' is enabled; otherwise the tool stops with an error before any work is done.
            bIsPath = (m_gpUtils.Exists(m_gpValue))
            Dim pOutVal As IGPValue = Nothing
            If bIsPath Then
                If pEnvMgr.OverwriteOutput Then
                    pOutVal = m_gpValue
                Else
                    message.AddError(2, strPath & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If
            pGPParam = paramvalues.Element(3)
            m_gpValue = pGPParam.Value
            If TypeOf m_gpValue Is IGPVariable Then m_gpValue = m_gpUtils.UnpackGPValue(m_gpValue)
            ' A non-numeric or empty distance falls back to the same input-derived minimum that
            ' Validate suggests.
            If IsNumeric(m_gpValue.GetAsText) Then
                sFLYDist = CDbl(m_gpValue.GetAsText)
            Else
                sFLYDist = NativeMethods.FindMinYDistanceP(pInFL)
            End If
            ' Both gates below run before the existing output is deleted, so a failure here leaves
            ' any previous output in place and only sets the error environment variable.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.SetToErrorEnvVariable(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If KeyTable.CheckExtensions(KeyTable.GetExtensionCode()) = False Then
                NativeMethods.SetToErrorEnvVariable(ResourceLoader.GetString(148))
                Exit Sub
            Else

                If pOutVal IsNot Nothing Then
                    message.AddWarning(strPath & ResourceLoader.GetString(153542))
                    ' The existing output is deleted only after the checks pass and just before
                    ' the new output is written to the same path.
                    m_gpUtils.Delete(pOutVal)
                End If

                Dim LORBEVANStringName As String = ResourceLoader.GetString(155425)
                sName = DisplayName
                Dim shortsName As String = ResourceLoader.GetString(155480), bISPGDB As Boolean = True
                Call DialogHelper.ExecuteFunctionMessage(shortsName, sName, bISPGDB)
                ' From here on, the Catch sends the same final DialogHelper call that the success
                ' and failure paths end with, so the progress display is not left open after an
                ' exception.
                bProgressOpen = True
                Dim EraseResultClass As IFeatureClass = Nothing
                ' EraseFeatures receives both input feature classes, the output path text and the
                ' distance; a Nothing result is treated as failure.
                EraseResultClass = FeatureMerger.EraseFeatures(pInFL, pInPoly, strPath, sFLYDist)
                If EraseResultClass Is Nothing Then
                    ' On failure the error message is built from resource text and the tool's
                    ' display name, followed by the failure and final progress calls.
                    message.AddError(2, ResourceLoader.GetString(153836) & sName & LORBEVANStringName)
                    shortsName = ResourceLoader.GetString(54021)
                    bISPGDB = True
                    Call DialogHelper.ExecuteFunctionMessage(shortsName, sName, bISPGDB)
                    shortsName = ResourceLoader.GetString(54036)
                    bISPGDB = False
                    Call DialogHelper.ExecuteFunctionMessage(shortsName, "", bISPGDB)
                    Exit Sub
                Else
                    shortsName = ResourceLoader.GetString(54127)
                    bISPGDB = True
                    Call DialogHelper.ExecuteFunctionMessage(shortsName, sName, bISPGDB)
                    shortsName = ResourceLoader.GetString(54036)
                    bISPGDB = False
                    Call DialogHelper.ExecuteFunctionMessage(shortsName, "", bISPGDB)
                End If

            End If

        Catch
            ' Exceptions from any step are reported as one error with their description, and
            ' nothing is rethrown to the framework.
            message.AddError(2, ResourceLoader.GetString(176812) & Err.Description)
            If bProgressOpen Then Call DialogHelper.ExecuteFunctionMessage(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
