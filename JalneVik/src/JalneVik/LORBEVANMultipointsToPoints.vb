' Converts a multipoint feature layer into a point feature class. An optional flag decides whether
' Z and M carry over to the output. ParameterInfo defines three parameters in a fixed order: input
' layer, output feature class, boolean flag. Validate caches those definitions in m_ParamTemplate,
' runs the framework's internal validation, and then packs a predicted output schema into
' parameter 1. That schema uses cloned input fields, one extra integer field, the point shape
' type, and Z/M settings driven by the flag. Execute reads the same three indexes, deletes an
' existing output only when overwrite is on, and hands creation to
' FeatureClassBuilder2.CreateFeatureClass while DialogHelper.ShowProgress reports progress.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports App
Namespace JalneVik
''' <summary>
''' Every IGPFunction member is implemented privately, so the geoprocessing framework reaches them
''' only through the interface.
''' </summary>
Public Class LORBEVANMultipointsToPoints : Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    'Initialise new GPUtilities instance
    Dim pvalx As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on its first call. The field stays Nothing until
    ''' then, and Execute never reads it.
    ''' </summary>
    Dim m_ParamTemplate As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One GPUtilities instance serves every unpack, decode, existence check, pack and delete in
    ''' this class.
    ''' </summary>
    Dim pLORBEVANUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass

    'GP functions & tools are expected to implement the IGPToolBackground interface. 
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The answer comes entirely from NativeMethods.IsBackgroundEnabled, and the setter
            ' discards whatever the framework assigns.
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)
            'do nothing
        End Set
    End Property

    ' IGPFunction read-only properties

    'Return the display name
    Private ReadOnly Property _
      IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get

            Return ResourceLoader.GetString(41937)
        End Get
    End Property
    Private ReadOnly Property _
      IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return NameFactory.CreateFunctionName(111)
        End Get
    End Property
    Private ReadOnly Property _
    IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1024
        End Get
    End Property
    Private ReadOnly Property _
    IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The resource string is appended straight to the application directory with no
            ' separator inserted, so it must carry its own leading separator.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property _
    IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(161180)
        End Get
    End Property
    Private ReadOnly Property _
      IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(6176)
        End Get
    End Property
    Private ReadOnly Property _
     IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' No custom dialog or renderer is supplied, so the framework's standard handling is
            ' used for both.
            Return Nothing
        End Get
    End Property
    Private Function _
        IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object _
        Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    'Is licensed
    Private Function _
    IGPFunction_IsLicensed() As Boolean _
    Implements IGPFunction.IsLicensed

        ' Licensing is decided only by KeyTable.IsLicensed here. Execute performs a separate key
        ' check of its own before doing any work.
        Return KeyTable.IsLicensed()

    End Function

    'Defines Parameter info
    Private ReadOnly Property _
    IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            ' If anything throws while the definitions are built, the property returns Nothing
            ' rather than a partially filled array.
            Try
                'Define new array of parameters to be returned from function
                Dim parameterArray As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                'Parameter input Feature layer
                Dim param_in_feature As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Restricting the domain to multipoint lets InternalValidate reject layers of any
                ' other geometry type.
                Dim pFCDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                pFCDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint)

                param_in_feature.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                param_in_feature.Domain = pFCDomain
                ' An empty layer value gives the parameter something to unpack before the user
                ' picks a layer.
                param_in_feature.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                param_in_feature.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param_in_feature.DisplayName = ResourceLoader.GetString(153949)
                param_in_feature.Name = ResourceLoader.GetString(153976)
                param_in_feature.Enabled = True
                param_in_feature.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ' Index 0. Validate and Execute both fetch the input by this position.
                parameterArray.Add(param_in_feature)

                'Parameter output point feature layer
                param_in_feature = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Index 1. Validate later replaces this value with a cloned description carrying
                ' the predicted output schema.
                param_in_feature.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                param_in_feature.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                param_in_feature.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                param_in_feature.DisplayName = ResourceLoader.GetString(154003)
                param_in_feature.Enabled = True
                param_in_feature.Name = ResourceLoader.GetString(154044)
                param_in_feature.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param_in_feature)

                ' Index 2, optional. Both Validate and Execute cast its unpacked value directly to
                ' IGPBoolean.
                param_in_feature = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                param_in_feature.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass()
                param_in_feature.Value = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass()
                param_in_feature.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param_in_feature.DisplayName = ResourceLoader.GetString(161237)
                param_in_feature.Enabled = True
                param_in_feature.Name = ResourceLoader.GetString(161258)
                param_in_feature.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(param_in_feature)

                'Assign array to return value of this function
                IGPFunction_ParameterInfo = parameterArray
            Catch

                Return Nothing
            End Try
        End Get
    End Property

    'Validates the input of the function
    Private Function _
      IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray _
          , ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
      As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        ' Created before the Try so the Catch block always has a message object to append to.
        Dim pMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Try
            NativeMethods.Initialize()

            ' m_ParamTemplate holds the parameter definitions; Execute reads the runtime values from a local
            ' array. Validate only builds the definitions when the field is still Nothing.
            If m_ParamTemplate Is Nothing Then
                ' Built once per instance and reused on later validations, so changes to
                ' ParameterInfo only show up on a new instance.
                m_ParamTemplate = IGPFunction_ParameterInfo
            End If
            'Call the default behaviour to get a sense of the errors in this function
            pMessages = pLORBEVANUtils.InternalValidate(m_ParamTemplate, paramvalues, updateValues, True, envMgr)

            ' The flag is read before the loop because the schema built for index 1 depends on it.
            ' A non-boolean value makes the cast throw, which ends in the Catch error.
            Dim targetParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(2)
            Dim pTransformSource As ESRI.ArcGIS.Geodatabase.IGPValue = pLORBEVANUtils.UnpackGPValue(targetParam)
            Dim pInputGRP As ESRI.ArcGIS.Geoprocessing.IGPBoolean = pTransformSource
            Dim pretain_z_m As Boolean = pInputGRP.Value

            Dim i As Integer
            ' Template, paramvalues and the message list are all indexed by the same position.
            ' This relies on InternalValidate returning one message per parameter in order.
            For i = 0 To m_ParamTemplate.Count - 1
                Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = m_ParamTemplate.Element(i)
                Dim targetParamx As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(i)
                pvalx = pLORBEVANUtils.UnpackGPValue(targetParamx)
                Dim pMessage As ESRI.ArcGIS.Geodatabase.IGPMessage = pMessages.GetMessage(i)

                ' Empty values are skipped, so no output schema is derived until the user has
                ' supplied an output path.
                If Not pvalx.IsEmpty Then

                    If i = 0 Then 'input param

                        'If the user specified an actual feature class that exists
                        If pLORBEVANUtils.Exists(pvalx) Then
                            Dim pinputName As String = pvalx.GetAsText
                            ' The normalized name stays local to this branch; no other code reads
                            ' it.
                            If pinputName.Contains(ResourceLoader.GetString(53818)) Then pinputName = PathNormalizer.Normalize(pinputName)

                        End If
                    ElseIf i = 1 Then 'out param
                        Dim pOutputName As String = pvalx.GetAsText
                        If pOutputName.Contains(ResourceLoader.GetString(53818)) Then pOutputName = PathNormalizer.Normalize(pOutputName)

                        ' An empty result means the output path was not classified, and parameter
                        ' 1 is then left as InternalValidate reported it. Any other result must
                        ' match one of the three resource strings below.
                        Dim poutputValidate As String = FieldHelper.GetOutputType(pOutputName)

                        If poutputValidate <> String.Empty Then
                            'get input FC
                            Dim pInitValue As ESRI.ArcGIS.Geodatabase.IGPValue
                            Dim tgtParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                            pInitValue = pLORBEVANUtils.UnpackGPValue(tgtParam)

                            Dim pInputTable As ESRI.ArcGIS.Geodatabase.IDETable
                            pInputTable = pLORBEVANUtils.DecodeDETable(pInitValue)
                            ' Exit For abandons the rest of the loop, so index 2 gets no further
                            ' checks after this.
                            If pInputTable Is Nothing Then Exit For

                            Dim pOutputFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
                            ' This is an interface cast of the same object, used to read HasZ and
                            ' HasM. It throws if the decoded input is not a feature class.
                            pOutputFeatureClass = pInputTable

                            'get fields
                            Dim pFldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
                            pFldsEdit = pInputTable.Fields
                            Dim pClone As ESRI.ArcGIS.esriSystem.IClone
                            pClone = pFldsEdit 'QI
                            Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
                            ' The fields are cloned so that adding a field below changes only the
                            ' copy, not the input's own description.
                            pFieldsEdit = pClone.Clone 'copy fields

                            Dim pOutputFields As ESRI.ArcGIS.Geodatabase.IFields
                            pOutputFields = Nothing
                            If poutputValidate = ResourceLoader.GetString(62093) Then
                                Dim pSrcFields As ESRI.ArcGIS.Geodatabase.IFields = pFieldsEdit
                                Dim colnames As Dictionary(Of String, String) = Nothing
                                ' For this output kind, the field list is run through
                                ' FieldHelper.ValidateFieldNames instead of being copied as is.
                                pOutputFields = FieldHelper.ValidateFieldNames(pSrcFields, colnames)
                            ElseIf poutputValidate = ResourceLoader.GetString(66182) Or poutputValidate = ResourceLoader.GetString(62112) Then
                                Dim blnAdded As Boolean = True

                                ' An error is raised only when the check returns True and also
                                ' clears blnAdded. If the check returns False, execution continues
                                ' to the field copy regardless of blnAdded.
                                If FieldHelper.CheckOutputWorkspace(pOutputName, blnAdded) = True Then
                                    If blnAdded = False Then
                                        ' The message at index i (the output) is replaced with a
                                        ' severity-2 error, and the loop stops.
                                        pMessages.ReplaceError(i, 2, pParam.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If

                                Dim pSrcFields As ESRI.ArcGIS.Geodatabase.IFields = pFieldsEdit
                                pOutputFields = FieldHelper.CopyFields(pSrcFields)
                            Else
                                ' Any other recognized kind is rejected with an error on the
                                ' output parameter.
                                pMessages.ReplaceError(i, 2, pParam.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If

                            ' If a helper returned Nothing, the plain clone from above is used
                            ' instead.
                            If pOutputFields IsNot Nothing Then pFieldsEdit = pOutputFields

                            Dim pPowerDisFldIndex As Long
                            ' FindField returns -1 when the field is absent, so the integer field
                            ' is added only then. An input that already has it keeps its existing
                            ' definition.
                            pPowerDisFldIndex = pFieldsEdit.FindField(ResourceLoader.GetString(64580))
                            'Add Fields
                            If pPowerDisFldIndex = -1 Then
                                Dim pPowerDisField As ESRI.ArcGIS.Geodatabase.IFieldEdit
                                pPowerDisField = New ESRI.ArcGIS.Geodatabase.FieldClass
                                pPowerDisField.Name = ResourceLoader.GetString(64580)
                                pPowerDisField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pPowerDisField)

                            End If
                            Dim pInputClone As ESRI.ArcGIS.esriSystem.IClone
                            ' Here pvalx holds the output value (index 1). It is cloned so the
                            ' schema edits land on a copy, which is then packed back.
                            pInputClone = pvalx 'QI

                            Dim pOutputFC As ESRI.ArcGIS.Geodatabase.IGPValue
                            pOutputFC = pInputClone.Clone

                            Dim pGetTab As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
                            pGetTab = pOutputFC

                            ' Z and M are only touched when the input has them. For example, input
                            ' HasZ True, HasM False and flag False gives output HasZ False, while
                            ' HasM on the clone keeps whatever it already had.
                            If pOutputFeatureClass.HasZ = True Then
                                If pretain_z_m = False Then
                                    pGetTab.HasZ = False
                                Else
                                    pGetTab.HasZ = True
                                End If
                            End If

                            If pOutputFeatureClass.HasM = True Then
                                If pretain_z_m = False Then
                                    pGetTab.HasM = False
                                Else
                                    pGetTab.HasM = True
                                End If
                            End If

                            ' The shape type is forced to point whatever geometry the input has.
                            pGetTab.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint

                            pInputTable = pGetTab

                            'set new fields to output fc
                            pInputTable.Fields = pFieldsEdit

                            pOutputFC = pInputTable

                            ' Packing the edited description back into the output parameter lets
                            ' the framework show the predicted schema before Execute runs.
                            pLORBEVANUtils.PackGPValue(pOutputFC, targetParamx)
                        End If

                    End If
                End If
            Next
            IGPFunction_Validate = pMessages
        Catch
            ' Any exception becomes a severity-2 error wrapped between two resource strings.
            ' Messages already produced by InternalValidate are kept.
            pMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            IGPFunction_Validate = pMessages
        End Try
    End Function

    'This is where the actual work is performed
    Private Sub _
      IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray _
          , ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager _
          , ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        ' Declared outside the Try and filled by reference in DecodeFeatureLayer.
        Dim pFCInput As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        ' Lets the Catch block close the progress display only if it was actually opened.
        Dim bProgressOpen As Boolean = False
        Try
            Dim gpParams As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            'Get the input
            Dim pTargetValue As ESRI.ArcGIS.Geoprocessing.IGPParameter = gpParams.Element(0)
            pvalx = pTargetValue.Value
            ' Model or script variables wrap their value, so they are unpacked to reach the
            ' underlying layer.
            If TypeOf pvalx Is IGPVariable Then
                pvalx = pLORBEVANUtils.UnpackGPValue(pvalx)
            End If
            Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' Fills both the feature class and the query filter from the layer value.
            pLORBEVANUtils.DecodeFeatureLayer(pvalx, pFCInput, pQueryFilter)

            Dim pTargetVal As ESRI.ArcGIS.Geoprocessing.IGPParameter = gpParams.Element(1)
            pvalx = pTargetVal.Value

            If TypeOf pvalx Is IGPVariable Then
                pvalx = pLORBEVANUtils.UnpackGPValue(pvalx)
            End If
            ' The output path as text, used both for messages and by the feature class builder.
            Dim strOutFC As String = pvalx.GetAsText

            'determine overwrite output setting & if file already exists
            Dim gpSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = envMgr

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is either recorded for later deletion (overwrite on) or stops the
            ' run with an error before anything is written.
            If pLORBEVANUtils.Exists(pvalx) Then
                If gpSettings.OverwriteOutput = True Then
                    pOutVal = pvalx
                Else
                    message.AddError(2, strOutFC & ResourceLoader.GetString(153605))
                    Exit Sub
                End If

            End If

            Dim targetParamx As ESRI.ArcGIS.Geoprocessing.IGPParameter = gpParams.Element(2)
            pvalx = targetParamx.Value
            If TypeOf pvalx Is IGPVariable Then
                pvalx = pLORBEVANUtils.UnpackGPValue(pvalx)
            End If
            ' Same direct cast as in Validate; a non-boolean value throws into the Catch block.
            Dim pInputGRP As ESRI.ArcGIS.Geoprocessing.IGPBoolean = pvalx
            Dim pretain_z_m As Boolean = pInputGRP.Value


            'Check License
            If Not KeyTable.ValidateKey(KeyTable.GetProductKey()) Then
                Dim pCmdTextX As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion is deferred until after the key check, and a warning is logged before the
            ' existing output is removed.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutFC & ResourceLoader.GetString(153542))
                pLORBEVANUtils.Delete(pOutVal)
            End If

            Dim pMsgSection As String = ResourceLoader.GetString(155425)
            Dim pHeadingTitle As String = IGPFunction_DisplayName
            Dim strmsg As String = ResourceLoader.GetString(155480)
            Dim blnRefresh As Boolean = True
            ' Opens the progress display; its return value is not used.
            Dim pMSGFrmRet As Boolean = DialogHelper.ShowProgress(strmsg, pHeadingTitle, blnRefresh)
            bProgressOpen = True
            ' All feature creation happens in this call, which receives the input class, output
            ' path, a resource string and the Z/M flag. Nothing signals failure.
            Dim pNewFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = FeatureClassBuilder2.CreateFeatureClass(pFCInput, strOutFC, ResourceLoader.GetString(54199), pretain_z_m)

            ' On failure, an error is logged, the display is updated, and then ShowProgress is
            ' called with refresh False and an empty title. The success path and the Catch block
            ' end with that same call.
            If pNewFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & pHeadingTitle & pMsgSection)
                strmsg = ResourceLoader.GetString(54021)
                blnRefresh = True
                DialogHelper.ShowProgress(strmsg, pHeadingTitle, blnRefresh)
                Dim strText As String = ResourceLoader.GetString(54036)
                Dim pText As String = ""
                blnRefresh = False
                Dim textDone = DialogHelper.ShowProgress(strText, pText, blnRefresh)
                Exit Sub
            End If
            ' On success, the display is updated once more and then finished with the same closing
            ' call.
            Dim pResText As String = ResourceLoader.GetString(54127)
            blnRefresh = True
            DialogHelper.ShowProgress(pResText, pHeadingTitle, blnRefresh)
            pResText = ResourceLoader.GetString(54036)
            strmsg = ""
            blnRefresh = False
            Dim pResult As Boolean = DialogHelper.ShowProgress(pResText, strmsg, blnRefresh)


        Catch
            ' The error text combines a resource string with Err.Description. The closing progress
            ' call is repeated only when bProgressOpen shows the display was opened.
            message.AddError(2, ResourceLoader.GetString(161273) & Err.Description)
            If bProgressOpen Then DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub


End Class
End Namespace
