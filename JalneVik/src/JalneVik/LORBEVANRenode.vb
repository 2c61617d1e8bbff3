' Defines a geoprocessing tool that reads a polyline feature layer and writes a new feature class
' to an output path. The framework reads ParameterInfo for two parameters: the input line layer at
' index 0 and the output feature class at index 1. It calls Validate while the user edits and
' Execute to run. Validate derives a preview schema for the output and packs it back into the
' output parameter. Execute decodes the input, handles an existing output under the overwrite
' setting, checks the license key, calls FeatureClassBuilder.CreateFeatureClass and reports
' progress through DialogHelper, with the shared fields carrying values between these steps.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataManagementTools
Imports App

Namespace JalneVik
Public Class LORBEVANRenode
    Implements IGPFunction
    Implements IGPToolBackground

    ' Locals
    Private m_GpUtilities As IGPUtilities
    ''' <summary>
    ''' Holds parameter definitions cached by Validate on its first call. Execute declares a local
    ''' of the same name holding the run's values, so it never reads this field.
    ''' </summary>
    Private paraminfo As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Scratch slot for the parameter value being handled. Validate and Execute both overwrite it
    ''' for each parameter, so it carries no meaning from one call to the next.
    ''' </summary>
    Private ptFCLayer As IGPValue

    Public Sub New()
        ' Must be created here, because Validate and Execute use it without a null check.
        m_GpUtilities = New GPUtilities
    End Sub 'New

    ''' <summary>
    ''' The setter ignores the value, so reading the property always returns
    ''' NativeMethods.CanRunInBackground().
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
            'Do Nothing
        End Set
    End Property

#Region "IGPFunction Members"


    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return My.Resources.Dialogs.GPName2240
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFullName(56), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1111
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain string concatenation joins the two parts, so the resource text must supply any
            ' separator after the directory path.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & My.Resources.ToolsToolboxAliases.ToolBoxHelpReNode
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.Resources.ToolsToolboxAliases.ToolBoxMetaDataReNode
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return My.Resources.ToolsToolboxAliases.ToolBoxAlias91
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is delegated to KeyTable.CheckLicense; Execute also validates the key
        ' separately before doing any work.
        Return KeyTable.CheckLicense()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            ' Any failure while building the definitions returns Nothing rather than throwing.
            ' Validate then stores Nothing, reports the failure through its own catch, and tries
            ' to rebuild on its next call.
            Try
                Dim parameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array

                ' InputWells 0
                Dim pInputWells As IGPParameterEdit = New GPParameter
                ' The domain restricts the input layer to polyline feature classes.
                Dim pFeatClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                pFeatClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pInputWells.DataType = New GPFeatureLayerType
                pInputWells.Domain = pFeatClassDomain
                ' Parameter order matters: Validate and Execute read element 0 as the input layer
                ' and element 1 as the output.
                pInputWells.Value = New GPFeatureLayer
                pInputWells.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInputWells.DisplayName = My.Resources.Dialogs.layerInputLineLayer
                pInputWells.Name = My.Resources.Dialogs.layerInputLineLayer1
                pInputWells.Enabled = True
                pInputWells.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(pInputWells)

                'Output Layer 1
                pInputWells = New GPParameter
                ' The output value starts as an empty DE feature class, which Validate replaces
                ' with a schema preview once a path is given.
                pInputWells.DataType = New DEFeatureClassType
                pInputWells.Value = New DEFeatureClass
                pInputWells.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pInputWells.DisplayName = My.Resources.Dialogs.OutputReNodelLayer
                pInputWells.Enabled = True
                pInputWells.Name = My.Resources.Dialogs.layerOutputReNodeLayer
                pInputWells.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(pInputWells)

                Return parameters

            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's own checks first, then walks the parameters in parallel with their
    ''' definitions. Only a non-empty output parameter whose path maps to a known field type leads
    ''' to a rebuilt output schema.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        ' Create the return messages object and the messages obj
        Dim pReturnMessages As IGPMessages = New GPMessages

        Try
            NativeMethods.EnsureLoaded()

            ' Parameter definitions are built once and then kept in paraminfo; Execute reads the
            ' run's values from its own local array.
            If paraminfo Is Nothing Then paraminfo = IGPFunction_ParameterInfo

            ' The returned messages are indexed per parameter, so GetMessage(i) and
            ' ReplaceError(i, ...) below refer to the same parameter as paraminfo.Element(i).
            pReturnMessages = m_GpUtilities.InternalValidate(paraminfo, paramvalues, updateValues, True, envMgr)

            Dim pTextString As String = String.Empty
            Dim strTest As String

            For i As Integer = 0 To paraminfo.Count - 1

                Dim pParam As IGPParameter = paraminfo.Element(i)
                ' paramvalues must have the same order and count as paraminfo, or this indexing
                ' reads the wrong parameter or fails.
                Dim pGPParam As IGPParameter = paramvalues.Element(i)

                ptFCLayer = m_GpUtilities.UnpackGPValue(pGPParam)

                Dim pMessage As IGPMessage = pReturnMessages.GetMessage(i)

                ' Empty parameters are skipped, so no schema is built until the user has entered
                ' an output path.
                If Not ptFCLayer.IsEmpty Then

                    If i = 0 Then
                        If m_GpUtilities.Exists(ptFCLayer) Then
                            Dim strTestFileInfo As String = ptFCLayer.GetAsText
                            If strTestFileInfo.Contains(".shp") Then
                                strTestFileInfo = PathNormalizer.RemoveExtension(strTestFileInfo)
                            End If

                        End If

                    ElseIf i = 1 Then
                        ' Output paths containing ".shp" pass through
                        ' PathNormalizer.RemoveExtension before the directory lookup.
                        strTest = ptFCLayer.GetAsText
                        If strTest.Contains(".shp") Then
                            strTest = PathNormalizer.RemoveExtension(strTest)

                        End If

                        ' An empty result from this lookup leaves the output parameter untouched.
                        pTextString = FieldHelper.GetValueForDirectory(strTest)

                        If Not pTextString = String.Empty Then
                            Dim pGpPArameter As IGPParameter = paramvalues.Element(0)
                            Dim pNewValue As IGPValue = m_GpUtilities.UnpackGPValue(pGpPArameter)

                            ' If the input cannot be decoded as a table, the messages are returned
                            ' as they are and the output keeps its current value.
                            Dim pDEFC As IDETable = m_GpUtilities.DecodeDETable(pNewValue)

                            If pDEFC Is Nothing Then Return pReturnMessages

                            Dim pFC As IDEFeatureClass = CType(pDEFC, IDEFeatureClass)

                            Dim pFields As IFieldsEdit = CType(pDEFC.Fields, IFieldsEdit)
                            ' The input's field collection is cloned, so adding fields below
                            ' changes only the copy and leaves the input's definition unchanged.
                            Dim pClone As IClone = CType(pFields, IClone)
                            Dim pNewFields As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)

                            Dim pAppendFields As IFieldsEdit = Nothing
                            Dim pFieldsNew As IFields = Nothing

                            Dim pIndex As Long

                            ' There are three outcomes: the string type adds string fields, either
                            ' of two number resources adds number fields, and any other value
                            ' turns the output's message into an error while the schema work
                            ' continues.
                            If pTextString = My.Resources.Tables.FieldTypeStr Then
                                pFieldsNew = FieldHelper.UniqueStringFieldsadd(pNewFields, Nothing)

                            ElseIf pTextString = My.Resources.ParameterString.NumberValue Or pTextString = My.Resources.ParameterString.NumberShortValue Then
                                pFieldsNew = FieldHelper.UniqueNumberFieldsadd(pNewFields)

                            Else
                                pReturnMessages.ReplaceError(i, 2, pParam.DisplayName & ResourceLoader.GetString(155366))

                            End If

                            ' If a helper returns Nothing, the cloned fields are kept as they
                            ' were.
                            If Not pFieldsNew Is Nothing Then pNewFields = CType(pFieldsNew, IFieldsEdit)

                            ' FindField returns -1 when the name is absent, so each field is added
                            ' at most once.
                            pIndex = pNewFields.FindField(My.Resources.Parameters.TargetField)

                            If pIndex = -1 Then
                                Dim pF As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pF.Name = My.Resources.Parameters.TargetField
                                pF.Type = esriFieldType.esriFieldTypeInteger
                                pNewFields.AddField(pF)
                            End If

                            pIndex = pNewFields.FindField(My.Resources.Parameters.ApnField)

                            If pIndex = -1 Then
                                Dim pF As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pF.Name = My.Resources.Parameters.ApnField
                                pF.Type = esriFieldType.esriFieldTypeInteger
                                pNewFields.AddField(pF)
                            End If

                            ' This collection is new and empty, so the three FindField checks
                            ' below always return -1 and all three fields are added.
                            pAppendFields = New Fields
                            pIndex = pAppendFields.FindField(My.Resources.Tables.Shape_Length)

                            If pIndex = -1 Then
                                Dim pF As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pF.Name = My.Resources.Tables.Shape_Length
                                pF.Type = esriFieldType.esriFieldTypeDouble
                                pAppendFields.AddField(pF)
                            End If

                            pIndex = pAppendFields.FindField(My.Resources.Tables.FNODE)

                            If pIndex = -1 Then
                                Dim pF As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pF.Name = My.Resources.Tables.FNODE
                                pF.Type = esriFieldType.esriFieldTypeInteger
                                pAppendFields.AddField(pF)
                            End If
                            pIndex = pAppendFields.FindField(My.Resources.Tables.TNODE)

                            If pIndex = -1 Then
                                Dim pF As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pF.Name = My.Resources.Tables.TNODE
                                pF.Type = esriFieldType.esriFieldTypeInteger
                                pAppendFields.AddField(pF)
                            End If
                            ' The output's current value is cloned, so the packed value is a new
                            ' object rather than the one read from the parameter.
                            Dim pClone1 As IClone = CType(ptFCLayer, IClone)
                            Dim pobj As IGPValue = CType(pClone1.Clone, IGPValue)
                            Dim pFCClass As IDEFeatureClass = CType(pobj, IDEFeatureClass)
                            ' The output holds the renoded lines, so its geometry type is
                            ' polyline, as the input is.
                            pFCClass.ShapeType = esriGeometryType.esriGeometryPolyline

                            pDEFC = CType(pFCClass, IDETable)

                            ' The output schema is replaced by exactly the three appended fields.
                            pDEFC.Fields = CType(pAppendFields, IFields)
                            pobj = CType(pDEFC, IGPValue)
                            ' Packing writes the preview back into the output parameter in
                            ' paramvalues, where the framework reads it.
                            m_GpUtilities.PackGPValue(pobj, pGPParam)

                        End If
                    End If
                End If
            Next i

            Return pReturnMessages

        Catch ex As Exception
            ' Any exception becomes one error whose text wraps Err.Description between two
            ' resource strings. The messages are returned instead of rethrowing the exception.
            pReturnMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pReturnMessages
        End Try
    End Function

    ''' <summary>
    ''' Resolves the input feature class and output path, settles the overwrite case, checks
    ''' licensing, then creates the output. Failures are reported through message and the status
    ''' display rather than thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Records whether a status display was opened, so the catch closes only a display this run
        ' started.
        Dim bStatusShown As Boolean = False
        Try
            Dim ptPolylineFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
            Dim paraminfo As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim pPolylineLayer As IGPParameter = paraminfo.Element(0)

            ptFCLayer = pPolylineLayer.Value

            ' Values held as variables are unpacked first, so decoding works on the underlying
            ' layer value.
            If TypeOf ptFCLayer Is IGPVariable Then
                ptFCLayer = m_GpUtilities.UnpackGPValue(ptFCLayer)
            End If

            ' DecodeFeatureLayer fills ptPolylineFeatureClass through its ByRef argument; the
            ' builder below uses that class.
            m_GpUtilities.DecodeFeatureLayer(ptFCLayer, ptPolylineFeatureClass, Nothing)

            pPolylineLayer = paraminfo.Element(1)
            ptFCLayer = pPolylineLayer.Value

            If TypeOf ptFCLayer Is IGPVariable Then
                ptFCLayer = m_GpUtilities.UnpackGPValue(ptFCLayer)
            End If

            ' The output path text is used in the messages and as the creation target.
            Dim UserWorkspace As String = ptFCLayer.GetAsText

            Dim pGpProcessor As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when the environment allows overwriting, once
            ' the checks below have passed; otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            If m_GpUtilities.Exists(ptFCLayer) Then
                If pGpProcessor.OverwriteOutput Then
                    pOutVal = ptFCLayer
                Else

                    message.AddError(2, UserWorkspace & My.Resources.ProcessorStr.ProcessorStr1)
                    Exit Sub

                End If
            End If

            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bReturn As Boolean = NativeMethods.ShowMessage("This tool requires an ArcGIS Standard or Advanced license to run correctly.")
                Return
            End If

            ' The key must pass KeyTable.IsValid. Both license gates return after a dialog but add
            ' no geoprocessing error, and since deletion follows them, an existing output survives
            ' a refused run.
            If (Not KeyTable.IsValid(KeyTable.ReadKey())) Then
                NativeMethods.ShowMessage("This tool requires an ArcGIS Standard or Advanced license to run correctly.")
                Return
            End If
            If pOutVal IsNot Nothing Then
                message.AddWarning(UserWorkspace & My.Resources.ProcessorStr.ProcessorStr)
                ' A warning is logged before an existing output is deleted, and this happens only
                ' when overwriting was allowed above.
                m_GpUtilities.Delete(pOutVal)
            End If
            Dim strSearchTitle As String = My.Resources.Dialogs.LicenseFileExceptionMessage

            Dim strMxdTitle As String = IGPFunction_DisplayName

            Dim strToolName As String = My.Resources.Dialogs.GPNewsFeeds

            Dim bUseMxd As Boolean = True
            ' The status display is opened before the builder runs; bStatusShown is set only once
            ' this call has been made.
            DialogHelper.ShowStatus(strToolName, strMxdTitle, bUseMxd)
            bStatusShown = True
            Dim pFeatClass As IFeatureClass
            ' The builder receives the input feature class and the output path; a Nothing result
            ' is treated as failure.
            pFeatClass = FeatureClassBuilder.CreateFeatureClass(ptPolylineFeatureClass, UserWorkspace)
            If pFeatClass Is Nothing Then

                ' On failure, an error is added and the status is updated twice, ending with the
                ' same call (ErrorString156, empty text, False) that closes the display on success
                ' and in the catch.
                message.AddError(2, My.Resources.ErrorMessages.ErrorString3551 & strMxdTitle & strSearchTitle)
                strToolName = ResourceLoader.GetString(54021)
                bUseMxd = True
                Dim bStarted As Boolean = DialogHelper.ShowStatus(strToolName, strMxdTitle, bUseMxd)
                strToolName = My.Resources.ErrorMessages.ErrorString156
                Dim SearchPattern As String = ""
                bUseMxd = False
                Dim bFinished As Boolean = DialogHelper.ShowStatus(strToolName, SearchPattern, bUseMxd)
                Return
            End If
            ' On success, the status is updated and then closed with the same final call used on
            ' the failure path.
            Dim SearchCriteria As String = My.Resources.Dialogs.NewsFeedStartHere
            bUseMxd = True
            DialogHelper.ShowStatus(SearchCriteria, strMxdTitle, bUseMxd)
            SearchCriteria = My.Resources.ErrorMessages.ErrorString156
            strToolName = ""
            bUseMxd = False
            DialogHelper.ShowStatus(SearchCriteria, strToolName, bUseMxd)

        Catch ex As Exception
            ' Exceptions become an error in message, and the display is closed only if this run
            ' opened it.
            message.AddError(2, My.Resources.ErrorMessages.ErrorString158 + Err.Description)
            If bStatusShown Then DialogHelper.ShowStatus(My.Resources.ErrorMessages.ErrorString156, "", False)
        End Try

    End Sub
#End Region


End Class

End Namespace
