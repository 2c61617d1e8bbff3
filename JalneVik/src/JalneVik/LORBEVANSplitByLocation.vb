' Defines a geoprocessing tool that takes a split feature layer, a polygon locator layer, an
' output workspace, a search radius, a join field and an optional predefined value field, and
' passes them to BufferBuilder.GPTOOLS_UTILS_FeatureToLocate. ParameterInfo builds the six
' parameter definitions in a fixed order, and Validate and Execute address them only by index 0 to
' 5, so all three must agree on that order. Validate caches the definitions in pParams on first
' use and fills the search radius from the area of the split layer until the user edits it.
' Execute reads the values, runs an installation check and a licence check, and then brackets the
' worker call with progress entries posted through DialogHelper.
Imports System.Text
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPToolBackground as well as IGPFunction, so the framework can ask whether the tool
''' may run in the background.
''' </summary>
Public Class LORBEVANSplitByLocation
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by the Validate loop and Execute; it holds whatever was unpacked last
    ''' and carries no meaning between calls.
    ''' </summary>
    Private pGPValue As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled lazily by Validate from ParameterInfo; Execute declares a
    ''' local of the same name and never reads this field.
    ''' </summary>
    Private pParams As IArray
    ''' <summary>
    ''' One utilities instance, used for every unpack, pack, decode, existence check and internal
    ''' validation in this class.
    ''' </summary>
    Private pUtilities As IGPUtilities = New GPUtilities

    ''' <summary>
    ''' The getter defers to the native call on every read; the setter discards what is assigned, so
    ''' the framework cannot change this value.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CLSBackground_get()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Also read by Execute as the process name shown in the progress entries.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(14268)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.CLSFullname_get(21)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1124
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The directory path and the resource string are joined as they are, with no separator
            ' inserted between them.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ""
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2776)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its default tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.IsLicensed.
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the definitions makes this property return Nothing
            ' instead of a partial array.
            Try
                Dim pUID As UID
                pUID = New UID
                'defines the UID of the class for the parameter custom UI.
                pUID.Value = "{26FE6E4F-94AF-4818-A7C9-5CB2A7458DAA}"

                Dim pArray As IArray
                ' The order of the Add calls below fixes the indices: 0 split layer, 1 locator
                ' layer, 2 output folder, 3 search radius, 4 join field, 5 predefined value field.
                pArray = New ESRI.ArcGIS.esriSystem.Array

                'Split Layer
                Dim pSplitFeatureLayerParam As IGPParameterEdit
                ' Index 0 has no geometry domain, so a feature layer of any geometry type is
                ' accepted.
                pSplitFeatureLayerParam = New GPParameter
                pSplitFeatureLayerParam.DataType = New GPFeatureLayerType
                pSplitFeatureLayerParam.Value = New GPFeatureLayer
                pSplitFeatureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pSplitFeatureLayerParam.DisplayName = ResourceLoader.GetString(153949)
                pSplitFeatureLayerParam.Name = ResourceLoader.GetString(153976)
                pSplitFeatureLayerParam.Enabled = True
                pSplitFeatureLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pSplitFeatureLayerParam)

                'Locator Layer
                Dim pLocatorLayerParam As IGPParameterEdit
                pLocatorLayerParam = New GPParameter
                Dim pfeatureClassDomain As IGPFeatureClassDomain
                pfeatureClassDomain = New GPFeatureClassDomain
                ' The domain limits index 1 to polygon layers.
                pfeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pLocatorLayerParam.DataType = New GPFeatureLayerType
                pLocatorLayerParam.Domain = pfeatureClassDomain
                pLocatorLayerParam.Value = New GPFeatureLayer
                pLocatorLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pLocatorLayerParam.DisplayName = ResourceLoader.GetString(175714)
                pLocatorLayerParam.Enabled = True
                ' This name is also passed to AddDependency for the join field, so the two
                ' resource IDs must stay the same.
                pLocatorLayerParam.Name = ResourceLoader.GetString(175739)
                pLocatorLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pLocatorLayerParam)

                'Output Folder
                Dim pOutputFolderParam As IGPParameterEdit3
                pOutputFolderParam = New GPParameter
                ' Index 2 is a workspace rather than a layer; Execute reads it only as text.
                pOutputFolderParam.DataType = New DEWorkspaceType
                pOutputFolderParam.Value = New DEWorkspace
                pOutputFolderParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pOutputFolderParam.DisplayName = ResourceLoader.GetString(160156)
                pOutputFolderParam.Enabled = True
                pOutputFolderParam.Name = ResourceLoader.GetString(160189)
                pOutputFolderParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pOutputFolderParam)

                'Search Radius
                Dim pSearchRadiusParam As IGPParameterEdit3
                pSearchRadiusParam = New GPParameter
                ' Index 3 is a double that Validate may overwrite with the split layer's area
                ' while the user has not altered it.
                pSearchRadiusParam.DataType = New GPDoubleType
                pSearchRadiusParam.Value = New GPDouble
                pSearchRadiusParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pSearchRadiusParam.DisplayName = ResourceLoader.GetString(175764)
                pSearchRadiusParam.Enabled = True
                pSearchRadiusParam.Name = ResourceLoader.GetString(175795)
                pSearchRadiusParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pSearchRadiusParam)

                'Join Field
                Dim pJoinFieldParam As IGPParameterEdit3
                pJoinFieldParam = New GPParameter
                pJoinFieldParam.DataType = New FieldType
                'Restrict the field types that can be chosen
                Dim pFieldDomain As IGPFieldDomain
                pFieldDomain = New GPFieldDomain
                ' Five field types are allowed for the join field: small integer, integer, single,
                ' double and string.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                pJoinFieldParam.Domain = pFieldDomain
                pJoinFieldParam.Value = New Field
                pJoinFieldParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pJoinFieldParam.DisplayName = ResourceLoader.GetString(177636)
                pJoinFieldParam.Enabled = True
                ' The dependency on the locator parameter makes the field choices come from the
                ' locator layer's fields.
                pJoinFieldParam.AddDependency(ResourceLoader.GetString(175739))
                pJoinFieldParam.Name = ResourceLoader.GetString(177657)
                pJoinFieldParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pJoinFieldParam.ControlCLSID = pUID
                pArray.Add(pJoinFieldParam)

                'Predefined Value Field
                Dim pPredefinedValueFieldParam As IGPParameterEdit3
                pPredefinedValueFieldParam = New GPParameter
                pPredefinedValueFieldParam.DataType = New GPStringType
                pPredefinedValueFieldParam.Value = New GPString
                pPredefinedValueFieldParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pPredefinedValueFieldParam.DisplayName = ResourceLoader.GetString(177678)
                pPredefinedValueFieldParam.Enabled = True
                pPredefinedValueFieldParam.Name = ResourceLoader.GetString(177691)
                ' Index 5 is the only optional parameter, so it may reach Execute as empty text.
                pPredefinedValueFieldParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pPredefinedValueFieldParam)

                'Return array
                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' Declared outside the loop so that the split layer decoded at index 0 is still available
        ' when index 1 compares spatial references.
        Dim pLayer As IFeatureClass = Nothing
        Dim pMessages As IGPMessages
        pMessages = New GPMessages
        Try
            NativeMethods.InitializeValidation()

            If pParams Is Nothing Then
                ' Definitions are built once per instance and reused on later validations.
                pParams = IGPFunction_ParameterInfo
            End If

            ' InternalValidate gives one message per parameter, in the same order, which is what
            ' ReplaceError and ReplaceWarning with index i rely on.
            pMessages = pUtilities.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)

            Dim pHardParam As IGPParameter

            Dim pAreaParam As IGPParameter
            Dim pArea As IGPValue

            Dim pMessage As IGPMessage
            Dim pLayerPath As String
            Dim pLayer2 As IFeatureClass = Nothing

            Dim geoDataset As IGeoDataset
            Dim feateSpatialReference As ISpatialReference
            Dim locateSpatialReference As ISpatialReference
            ' Area stays 0 when index 0 is empty or its layer does not exist, and a zero area
            ' turns off the ratio warnings at index 3.
            Dim Area As Double

            'Loop through each parameter to specify a particular parameter for validation
            For i As Integer = 0 To pParams.Count - 1
                Dim pParam As IGPParameter = pParams.Element(i)
                pHardParam = paramvalues.Element(i)
                pGPValue = pUtilities.UnpackGPValue(pHardParam)
                pMessage = pMessages.GetMessage(i)

                ' Empty values get no custom checks and keep only what InternalValidate reported.
                If Not pGPValue.IsEmpty Then

                    If i = 0 Then
                        If pUtilities.Exists(pGPValue) Then
                            pLayerPath = pGPValue.GetAsText
                            If pLayerPath.Contains("Layers:") Then pLayerPath = PathNormalizer.CLSGPTool_ReplaceGroupLayerNames(pLayerPath)
                            pUtilities.DecodeFeatureLayer(pGPValue, pLayer, Nothing)
                            ' The area comes from the native helper for the decoded split layer,
                            ' and it feeds both the radius default and the index 3 warnings.
                            Area = NativeMethods.CLSGPTool_GetArea(pLayer)
                            pAreaParam = paramvalues.Element(3)
                            ' Altered is False until the user edits the radius, so each validation
                            ' pass overwrites the radius with the current area; once the user
                            ' edits it, their value is kept.
                            If pAreaParam.Altered = False Then
                                pArea = pUtilities.UnpackGPValue(pAreaParam)
                                pArea.SetAsText(Area.ToString(""))
                                pUtilities.PackGPValue(pArea, pAreaParam)
                                ' Validation runs again so the messages reflect the radius just
                                ' packed; this replaces the whole message list, which is safe
                                ' because no custom message has been set yet at index 0.
                                pMessages = pUtilities.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)
                            End If
                        End If

                    ElseIf i = 1 Then
                        If pUtilities.Exists(pGPValue) Then
                            pLayerPath = pGPValue.GetAsText
                            If pLayerPath.Contains("Layers:") Then pLayerPath = PathNormalizer.CLSGPTool_ReplaceGroupLayerNames(pLayerPath)
                            pUtilities.DecodeFeatureLayer(pGPValue, pLayer2, Nothing)

                            'Get the spatial reference of the input layer
                            'and compare it to that of the locator layer
                            If Not pLayer Is Nothing Then

                                geoDataset = pLayer
                                feateSpatialReference = geoDataset.SpatialReference
                                geoDataset = pLayer2
                                locateSpatialReference = geoDataset.SpatialReference
                                ' A mismatch between the two spatial references is reported as an
                                ' error on the locator parameter.
                                If NativeMethods.CLSGPTool_CompareSpatialReference(feateSpatialReference, locateSpatialReference) = False Then
                                    pMessages.ReplaceError(i, 2, ResourceLoader.GetString(177808))
                                End If
                            End If

                        End If

                    ElseIf i = 2 Then
                        pLayerPath = pGPValue.GetAsText
                        If pLayerPath.Contains("Layers:") Then pLayerPath = PathNormalizer.CLSGPTool_ReplaceGroupLayerNames(pLayerPath)

                    ElseIf i = 3 Then
                        ' The branches are tested in order and the first match wins. With Area 50:
                        ' radius 0.2 is below 50/100 = 0.5 and warns small; radius 60000 passes
                        ' the 5000000 and 0.5 tests, exceeds 50*1000 = 50000 and warns large;
                        ' radius 600 matches nothing. Any radius above Area*100000 is also above
                        ' Area*1000, so both large branches give the same warning.
                        If CDbl(pGPValue.GetAsText) < 0 Then
                            pMessages.ReplaceError(i, 2, pParam.DisplayName & " Must be a Positive Value")
                        ElseIf CDbl(pGPValue.GetAsText) = 0 Then
                            ' A zero radius is only a warning, not an error, so the tool can still
                            ' run.
                            pMessages.ReplaceWarning(i, "The Search Radius Entered is Equal to 0, No 'Locate' Features will be Produced")
                        ElseIf CDbl(pGPValue.GetAsText) > Area * 100000 And Not Area = 0 Then
                            pMessages.ReplaceWarning(i, "The Search Radius Entered is Relatively Large Compared to the Area of the Target Split Feature Layer")
                        ElseIf CDbl(pGPValue.GetAsText) < Area / 100 And Not Area = 0 Then
                            pMessages.ReplaceWarning(i, "The Search Radius Entered is Relatively Small Compared to the Area of the Target Split Feature Layer")
                        ElseIf CDbl(pGPValue.GetAsText) > Area * 1000 And Not Area = 0 Then
                            pMessages.ReplaceWarning(i, "The Search Radius Entered is Relatively Large Compared to the Area of the Target Split Feature Layer")
                        End If

                    ElseIf i = 4 Then
                        'Do Nothing
                    ElseIf i = 5 Then
                        'Do Nothing
                    End If
                End If
            Next i

            Return pMessages
        Catch ex As Exception
            ' The exception is added as an error to the messages gathered so far, and those
            ' messages are returned instead of the exception being rethrown.
            pMessages.AddError(2, "An error occured trying to validate parameters. " & Err.Description & ".")
            Return pMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Records whether a start entry was posted, so that the Catch block closes the progress
        ' display only in that case.
        Dim bEntryPosted As Boolean = False

        Try
            Dim pOutputLayer As IFeatureClass = Nothing
            Dim pLocatorLayer As IFeatureClass = Nothing

            Dim pStringFolder As String

            Dim pSearchRadius As Double

            Dim pJoinFieldname As String

            Dim pPreDefinedValueFieldName As String

            ' From here on, a local pParams holds the supplied values; the field keeps the
            ' definitions built by ParameterInfo.
            Dim pParams As IArray = paramvalues

            Dim pExtentParam As IGPParameter = pParams.Element(0)
            pGPValue = pExtentParam.Value

            ' Each value is unpacked first when it arrives as an IGPVariable, so that decoding and
            ' GetAsText see the underlying value.
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pUtilities.UnpackGPValue(pGPValue)
            End If

            ' The split layer from index 0 is decoded into pOutputLayer and becomes the first
            ' argument of the worker call.
            pUtilities.DecodeFeatureLayer(pGPValue, pOutputLayer, Nothing)

            pExtentParam = pParams.Element(1)
            pGPValue = pExtentParam.Value

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pUtilities.UnpackGPValue(pGPValue)
            End If

            pUtilities.DecodeFeatureLayer(pGPValue, pLocatorLayer, Nothing)

            pExtentParam = pParams.Element(2)
            pGPValue = pExtentParam.Value

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pUtilities.UnpackGPValue(pGPValue)
            End If

            pStringFolder = pGPValue.GetAsText

            pExtentParam = pParams.Element(3)
            pGPValue = pExtentParam.Value

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pUtilities.UnpackGPValue(pGPValue)
            End If

            ' CDbl throws on text that is not numeric, and the Catch below turns that into an
            ' error message.
            pSearchRadius = CDbl(pGPValue.GetAsText)

            pExtentParam = pParams.Element(4)
            pGPValue = pExtentParam.Value

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pUtilities.UnpackGPValue(pGPValue)
            End If

            pJoinFieldname = pGPValue.GetAsText

            pExtentParam = pParams.Element(5)
            pGPValue = pExtentParam.Value

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pUtilities.UnpackGPValue(pGPValue)
            End If

            ' Index 5 is optional, so this text may be empty when the worker receives it.
            pPreDefinedValueFieldName = pGPValue.GetAsText

            'Installation check
            Dim intExeCode As Integer = 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)
            If intExeCode <> 10 Then
                Dim blnMsg As Boolean = NativeMethods.CLSMsgMessageBox_Show(ResourceLoader.GetString(148))
                Exit Sub
            End If
            'License Checking
            If Not KeyTable.Check4Licence(KeyTable.Check4Licence_get()) Then
                Dim blnMsg As Boolean = NativeMethods.CLSMsgMessageBox_Show(ResourceLoader.GetString(148))
                Exit Sub
            End If

            Dim blnOK As Boolean
            Dim strMessage As String = ResourceLoader.GetString(155425)
            Dim strName As String = IGPFunction_DisplayName
            Dim blnFlag As Boolean

            blnFlag = True
            ' The start entry is posted before the worker runs, and bEntryPosted is set just after
            ' it.
            blnOK = DialogHelper.CLSUIToolInfo_AddProcess_set(ResourceLoader.GetString(155480), strName, blnFlag)
            bEntryPosted = True

            Dim blnValue As Boolean

            ' The predefined value field name is passed before the join field name, the reverse of
            ' their parameter order; the last two arguments are fixed as False and Nothing.
            blnValue = BufferBuilder.GPTOOLS_UTILS_FeatureToLocate(pOutputLayer, pLocatorLayer, pStringFolder, pSearchRadius, pPreDefinedValueFieldName, pJoinFieldname, False, Nothing)

            If blnValue = False Then
                ' On failure an error is added, then a failure entry named after the tool is
                ' posted, followed by the closing entry with an empty name and the flag False.
                message.AddError(2, String.Concat(ResourceLoader.GetString(153836), strName, strMessage))
                Dim strText As String = ResourceLoader.GetString(54021)
                blnFlag = True
                blnOK = DialogHelper.CLSUIToolInfo_AddProcess_set(strText, strName, blnFlag)

                strText = ResourceLoader.GetString(54036)
                Dim strEmpty As String = ""
                blnFlag = False
                DialogHelper.CLSUIToolInfo_AddProcess_set(strText, strEmpty, blnFlag)
            Else
                ' On success a success entry named after the tool is posted, followed by the same
                ' closing entry as in the failure branch.
                Dim strText As String = ResourceLoader.GetString(54127)
                blnFlag = True
                blnOK = DialogHelper.CLSUIToolInfo_AddProcess_set(strText, strName, blnFlag)

                strText = ResourceLoader.GetString(54036)
                Dim strEmpty As String = ""
                blnFlag = False
                blnOK = DialogHelper.CLSUIToolInfo_AddProcess_set(strText, strEmpty, blnFlag)
            End If

        Catch
            message.AddError(2, "An error occured trying to execute the tool. " & Err.Description)
            ' The closing entry is posted only if the start entry was, so the progress display is
            ' never closed without having been opened.
            If bEntryPosted Then DialogHelper.CLSUIToolInfo_AddProcess_set(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

End Class
End Namespace
