' Defines a geoprocessing tool that clips an input feature layer with a layer of polygon cutting
' features, producing a new feature class at a given cell size. The tool declares four parameters
' in a fixed order: input, cutting features, output and cell size. Validate and Execute both read
' the parameters by that same index. Validate fills in a default cell size from the input and
' checks that the two inputs share a spatial reference. It also prepares the output schema, adding
' a key field and copying the input shape type, and warns on unusual cell sizes. Execute decodes
' the same parameters, handles an existing output, runs key checks and then hands the work to
' FeatureMerger.DoClip behind a progressor.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geometry.esriSpatialReferenceResolution
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANClip : Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each reassigns it per parameter, so it carries
    ''' no meaning between calls.
    ''' </summary>
    Dim pValue As IGPValue
    ''' <summary>
    ''' Cached parameter definitions from ParameterInfo, filled on the first Validate call and
    ''' reused on later calls to this instance.
    ''' </summary>
    Dim pParameters As IArray
    ''' <summary>
    ''' One utilities object serves every unpack, pack, decode, exists and delete call made by this
    ''' instance.
    ''' </summary>
    Dim m_gpUtilities As GPUtilities = New GPUtilitiesClass

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The setter below discards its value, so only this native check decides whether the
            ' tool may run in the background.
            Return NativeMethods.IsGPBackground()
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ResourceLoader.GetString(50250)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            IGPFunction_FullName = CType(NameFactory.GetFullNameObject(132), IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1017
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(176121)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = ResourceLoader.GetString(7127)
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
        ' Licensing is decided entirely by KeyTable.GPLicense; Execute still runs its own key
        ' checks before it writes anything.
        IGPFunction_IsLicensed = KeyTable.GPLicense()
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' The order in which parameters are added here sets the indices used everywhere else:
            ' 0 input, 1 cutting, 2 output, 3 cell size.
            Try
                Dim pParamArray As IArray = New ArrayClass
                Dim pDomain As IGPFeatureClassDomain
                Dim pParamEdit As IGPParameterEdit = New GPParameterClass

                ' Input features
                pParamEdit.DataType = New GPFeatureLayerTypeClass
                pParamEdit.Value = New GPFeatureLayerClass
                pParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = ResourceLoader.GetString(153949)
                pParamEdit.Name = ResourceLoader.GetString(153976)
                pParamEdit.Enabled = True
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParamEdit)

                ' Cutting features (polygons only)
                pParamEdit = New GPParameterClass
                ' The domain admits polygon feature classes only, so line or point layers are
                ' rejected as cutting features during internal validation.
                pDomain = New GPFeatureClassDomainClass
                pDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParamEdit.DataType = New GPFeatureLayerTypeClass
                pParamEdit.Domain = pDomain
                pParamEdit.Value = New GPFeatureLayerClass
                pParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = ResourceLoader.GetString(175714)
                pParamEdit.Enabled = True
                pParamEdit.Name = ResourceLoader.GetString(175739)
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParamEdit)

                ' Output feature class
                pParamEdit = New GPParameterClass
                pParamEdit.DataType = New DEFeatureClassTypeClass
                pParamEdit.Value = New DEFeatureClassClass
                pParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParamEdit.DisplayName = ResourceLoader.GetString(154003)
                pParamEdit.Name = ResourceLoader.GetString(154044)
                pParamEdit.Enabled = True
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParamEdit)

                ' Cellsize
                pParamEdit = New GPParameterClass
                pParamEdit.DataType = New GPDoubleTypeClass
                pParamEdit.Value = New GPDoubleClass
                pParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = ResourceLoader.GetString(175764)
                pParamEdit.Enabled = True
                pParamEdit.Name = ResourceLoader.GetString(175795)
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParamEdit)

                IGPFunction_ParameterInfo = pParamArray
            Catch
                ' Any failure while building the definitions yields Nothing rather than a partial
                ' array.
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Runs the standard internal validation first, then walks the parameters in index order and
    ''' adjusts messages and values per index. The order matters because dcell and pFeatureClass1
    ''' are set at index 0 and read at indices 1 and 3.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, _
    ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim dcell As Double
        Dim pFeatureClass1 As IFeatureClass = Nothing
        Dim pFeatureClass2 As IFeatureClass = Nothing
        Dim pMsgAll As IGPMessages = New GPMessagesClass
        Dim pError As IGPMessage
        Dim pParamvalue As IGPParameter
        Dim pParam As IGPParameter

        Try
            ' Message state is initialised natively before any validation message is produced.
            NativeMethods.InitGPMessages()
            ' The parameter definitions are built once and cached in the field. Later calls reuse
            ' them.
            If pParameters Is Nothing Then pParameters = IGPFunction_ParameterInfo
            ' One message per parameter is returned, so pMsgAll.GetMessage(i) and ReplaceError(i,
            ' ...) address parameter i.
            pMsgAll = m_gpUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

            ' Set the properties of the parameters
            For i As Integer = 0 To pParameters.Count - 1
                pParamvalue = pParameters.Element(i)
                pParam = paramvalues.Element(i)
                pValue = m_gpUtilities.UnpackGPValue(pParam)
                pError = pMsgAll.GetMessage(i)

                ' Get the messages associated with the current parameter
                If Not pValue.IsEmpty Then

                    ' Validation for Features
                    If i = 0 Then 'Input Features
                        ' The feature class is decoded only when the layer or dataset actually
                        ' exists.
                        If m_gpUtilities.Exists(pValue) Then
                            Dim strValue As String = pValue.GetAsText
                            If strValue.Contains(ResourceLoader.GetString(53818)) Then
                                strValue = PathNormalizer.ConvertLanguageString(strValue)
                            End If
                            Call m_gpUtilities.DecodeFeatureLayer(pValue, pFeatureClass1, Nothing)
                            ' dcell stays 0 if the input is empty or missing, which turns off the
                            ' ratio warnings for index 3.
                            dcell = NativeMethods.GetMeanCellSize(pFeatureClass1)
                            Dim paramCellsize As IGPParameter = paramvalues.Element(3)
                            ' Altered is set once the user edits the value, so a typed cell size
                            ' is never overwritten by the computed default.
                            If Not paramCellsize.Altered Then
                                Dim pCellSizeValue As IGPValue = m_gpUtilities.UnpackGPValue(paramCellsize)
                                Dim pMError As IGPMessage = pCellSizeValue.SetAsText(dcell.ToString(ResourceLoader.GetString(176148)))
                                Call m_gpUtilities.PackGPValue(pCellSizeValue, paramCellsize)
                                ' Store off any error 
                                pMsgAll = m_gpUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)
                            End If
                        End If
                    ElseIf i = 1 Then 'Cuttingfeatures
                        If m_gpUtilities.Exists(pValue) Then
                            Dim strValue As String = pValue.GetAsText
                            If strValue.Contains(ResourceLoader.GetString(53818)) Then
                                strValue = PathNormalizer.ConvertLanguageString(strValue)
                            End If
                            Call m_gpUtilities.DecodeFeatureLayer(pValue, pFeatureClass2, Nothing)
                            ' Check out if the input and cutting features have the same spatialreference
                            If Not pFeatureClass1 Is Nothing Then
                                Dim pDataset1 As IGeoDataset = pFeatureClass1
                                Dim pSpatialRef1 As ISpatialReference = pDataset1.SpatialReference
                                Dim pDataset2 As IGeoDataset = pFeatureClass2
                                Dim pSpatialRef2 As ISpatialReference = pDataset2.SpatialReference
                                ' A mismatch is reported as an error on the cutting-features
                                ' parameter, not on the input.
                                If Not NativeMethods.IsEqualSpatialReference(pSpatialRef1, pSpatialRef2) Then
                                    pMsgAll.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                End If
                            End If
                        End If
                    ElseIf i = 2 Then 'Output
                        Dim strValue As String = pValue.GetAsText
                        If strValue.Contains(ResourceLoader.GetString(53818)) Then
                            strValue = PathNormalizer.ConvertLanguageString(strValue)
                        End If
                        ' GetFilePath classifies the output location. The result is matched
                        ' against three resource strings to choose how the output fields are
                        ' built.
                        Dim pFolder As String = FieldHelper.GetFilePath(strValue)
                        If pFolder <> String.Empty Then
                            Dim pDEparam As IGPParameter = paramvalues.Element(0)
                            Dim pvalue2 As IGPValue = m_gpUtilities.UnpackGPValue(pDEparam)
                            Dim pDETable As IDETable = m_gpUtilities.DecodeDETable(pvalue2)
                            ' With no decodable input table the loop ends here, so index 3
                            ' receives no cell-size checks on this pass.
                            If pDETable Is Nothing Then Exit For
                            Dim pDEFeatureClass As IDEFeatureClass = pDETable
                            Dim pFields As IFields
                            Dim pFieldsEdit As IFieldsEdit
                            pFields = pDETable.Fields
                            Dim pClone As IClone = pFields
                            ' The input fields are cloned so the schema edits below do not touch
                            ' the input's own field set.
                            pFieldsEdit = pClone.Clone
                            Dim pNewoutFields As IFields = Nothing

                            ' For the first location kind the fields come from GetDEFields. The
                            ' other two kinds get a geodatabase existence check before their
                            ' fields are built.
                            If pFolder = ResourceLoader.GetString(62093) Then
                                pNewoutFields = FieldHelper.GetDEFields(pFields, Nothing)
                            ElseIf pFolder = ResourceLoader.GetString(66182) _
                            Or pFolder = ResourceLoader.GetString(62112) Then 'FGDB or FD
                                Dim testBoolean As Boolean = True
                                ' GeodatabaseExist reports through testBoolean. A false value
                                ' there gives an error on the output and stops the loop.
                                If FieldHelper.GeodatabaseExist(strValue, testBoolean) Then
                                    If Not testBoolean Then
                                        pMsgAll.ReplaceError(i, 2, pParam.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pNewoutFields = FieldHelper.GetGeodatabaseFields(pFieldsEdit)
                            Else
                                ' Any other location kind is an error on the output parameter and
                                ' stops further checks.
                                pMsgAll.ReplaceError(i, 2, pParam.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If

                            ' If no converted field set was produced, the cloned input fields are
                            ' used unchanged.
                            If Not pNewoutFields Is Nothing Then
                                pFieldsEdit = pNewoutFields
                            End If

                            ' Alter a Key field
                            Dim pLong As Long = pFieldsEdit.FindField(ResourceLoader.GetString(173282))
                            If pLong = -1 Then
                                Dim pFieldEdit As IFieldEdit = New Field
                                pFieldEdit.Name = ResourceLoader.GetString(173282)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pFieldEdit)
                            End If
                            ' Setting the geometrytype
                            pClone = pValue
                            Dim pGPValue_Set As IGPValue = pClone.Clone

                            Dim pDEFeatureSet As IDEFeatureClass = pGPValue_Set
                            pDEFeatureSet.ShapeType = pDEFeatureClass.ShapeType
                            Dim pTable As IDETable = pDEFeatureSet
                            pTable.Fields = pFieldsEdit
                            pValue = pTable
                            Call m_gpUtilities.PackGPValue(pValue, pParam)
                        End If
                        'Parameter 4 is Cellsize
                    ElseIf i = 3 Then
                        ' Checks run as one chain, so only the first matching case sets a message.
                        ' Negative is an error and zero is a warning. The ratio warnings apply
                        ' only when dcell is not 0.
                        If CDbl(pValue.GetAsText) < 0 Then
                            pMsgAll.ReplaceError(i, 2, pParamvalue.DisplayName & ResourceLoader.GetString(153445))
                        ElseIf CDbl(pValue.GetAsText) = 0 Then
                            pMsgAll.ReplaceWarning(i, ResourceLoader.GetString(176155))
                        ElseIf CDbl(pValue.GetAsText) > dcell * 100000 And dcell <> 0 Then
                            pMsgAll.ReplaceWarning(i, ResourceLoader.GetString(176282))
                        ElseIf CDbl(pValue.GetAsText) < dcell / 100 And dcell <> 0 Then
                            pMsgAll.ReplaceWarning(i, ResourceLoader.GetString(176444))
                        ElseIf CDbl(pValue.GetAsText) > dcell * 1000 And dcell <> 0 Then
                            pMsgAll.ReplaceWarning(i, ResourceLoader.GetString(176602))
                        End If
                    End If
                End If
            Next
            IGPFunction_Validate = pMsgAll
        Catch
            pMsgAll.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            IGPFunction_Validate = pMsgAll
        End Try
    End Function
    ''' <summary>
    ''' Reads the four parameters by index and decodes both inputs. It decides how to treat an
    ''' existing output, resolves the cell size and runs key checks. Only then does it delete the
    ''' old output, run the clip and report through messages and the progressor.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pFClass1 As IFeatureClass = Nothing
        Dim pFClass2 As IFeatureClass = Nothing
        Dim pFClassOut As IFeatureClass
        Dim ClipSize As Double

        Dim bProgressOpen As Boolean = False
        Try
            ' A local pParameters holds the runtime values; the field keeps the cached
            ' definitions for later Validate calls on this instance.
            Dim pParameters As IArray = paramvalues
            Dim pParam As IGPParameter

            ' Each value may come through a variable, so it is unpacked before decoding.
            pParam = pParameters.Element(0)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then pValue = m_gpUtilities.UnpackGPValue(pValue)
            Call m_gpUtilities.DecodeFeatureLayer(pValue, pFClass1, Nothing)

            pParam = pParameters.Element(1)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then pValue = m_gpUtilities.UnpackGPValue(pValue)
            Call m_gpUtilities.DecodeFeatureLayer(pValue, pFClass2, Nothing)

            pParam = pParameters.Element(2)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then pValue = m_gpUtilities.UnpackGPValue(pValue)
            ' The output is kept as text because DoClip takes the destination as a path string.
            Dim pParameterOutput As String = pValue.GetAsText

            Dim pGPSettings As IGeoProcessorSettings = envMgr

            ' An existing output is deleted with a warning only when overwrite is on. Otherwise an
            ' error is added. The delete happens only after the key checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            ' Only the decision is made here. With overwrite off the tool stops with an error, and
            ' the actual delete waits until the checks below pass.
            If m_gpUtilities.Exists(pValue) Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = pValue
                Else
                    message.AddError(2, pParameterOutput & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            pParam = pParameters.Element(3)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then pValue = m_gpUtilities.UnpackGPValue(pValue)
            ' A non-numeric or empty cell size falls back to the input's mean cell size, the same
            ' default Validate offers.
            If IsNumeric(pValue.GetAsText) Then ClipSize = CDbl(pValue.GetAsText) Else ClipSize = NativeMethods.GetMeanCellSize(pFClass1)
            ' If this combination of table entries does not sum to 10, the tool stops with an
            ' error before any output is deleted or written.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.GPSendMessageError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A failed key check also stops the tool before any existing output is removed.
            If Not KeyTable.IsKeyValid(KeyTable.GetKey()) Then
                Call NativeMethods.GPSendMessageError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The existing output is deleted only now, with a warning, after every check that
            ' could stop the run has passed.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pParameterOutput & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            '******************************************************************************
            'Defining the toolpath for catalogioning in XML
            Dim pToolPath As String
            Dim toolAlias As String

            pToolPath = ResourceLoader.GetString(155425)
            toolAlias = IGPFunction_DisplayName
            ' bProgressOpen is set right after the progressor opens so the Catch block knows
            ' whether it must close it.
            Call DialogHelper.SetProgressor(ResourceLoader.GetString(155480), toolAlias, True)
            bProgressOpen = True

            ' DoClip does the clipping and creation of the output. A Nothing result is treated as
            ' failure.
            pFClassOut = FeatureMerger.DoClip(pFClass1, pFClass2, pParameterOutput, ClipSize, ResourceLoader.GetString(54199), ResourceLoader.GetString(56417), ResourceLoader.GetString(56462))

            ' On failure an error names the tool and path. The progressor shows its end state and
            ' then closes before the exit.
            If pFClassOut Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & toolAlias & pToolPath)
                Call DialogHelper.SetProgressor(ResourceLoader.GetString(54021), toolAlias, True)
                Call DialogHelper.SetProgressor(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                ' On success the progressor shows its end state and closes. The output is not
                ' otherwise reported through messages.
                Call DialogHelper.SetProgressor(ResourceLoader.GetString(54127), toolAlias, True)
                Call DialogHelper.SetProgressor(ResourceLoader.GetString(54036), "", False)
            End If

        Catch
            ' Any exception becomes an error carrying the exception text, and the progressor is
            ' closed only if it was opened.
            message.AddError(2, ResourceLoader.GetString(176812) & Err.Description)
            If bProgressOpen Then Call DialogHelper.SetProgressor(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

End Class
End Namespace
