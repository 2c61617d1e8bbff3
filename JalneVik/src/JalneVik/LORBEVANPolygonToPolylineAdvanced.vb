' Declares a geoprocessing tool that takes a polygon feature layer and writes a polyline feature
' class. It also takes a length value, a direction field and an optional second output. The
' framework reads ParameterInfo to build five parameters, calls Validate repeatedly while they are
' edited, and then calls Execute with the same positional order. Validate proposes a length from a
' distance measured on the input, and it predicts both output schemas by cloning the input fields
' and adding extra fields. Execute reads the parameters by index, handles overwriting, checks
' licensing and hands the conversion to PolygonGeneralizer, so indexes 0 to 4 must stay aligned in
' all three places.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements both the function contract the framework calls and the background-execution flag, and
''' keeps per-instance state that Validate and Execute share.
''' </summary>
Public Class LORBEVANPolygonToPolylineAdvanced
    Implements IGPFunction, IGPToolBackground
#Region "Private Variables"

    ''' <summary>
    ''' Scratch holder for the parameter value currently being inspected; both Validate and Execute
    ''' overwrite it for each parameter, so it carries no meaning between calls.
    ''' </summary>
    Private m_pValue As IGPValue
    ''' <summary>
    ''' Cached parameter definitions, built lazily by Validate from ParameterInfo and indexed in
    ''' step with the incoming parameter values.
    ''' </summary>
    Private m_pArgArray As IArray
    ''' <summary>
    ''' Single helper instance through which every unpack, pack, decode, existence, delete and
    ''' internal-validation call is made.
    ''' </summary>
    Private m_gpUtilities As GPUtilities
#End Region

    Public Sub New()

        ' Instantiate the Geoprocessing utility object
        m_gpUtilities = New GPUtilities

    End Sub

#Region "IGPFunction Members"

    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' Evaluated on every read; the setter below discards any assigned value, so the native
            ' result always wins.
            CanRunInBackground = NativeMethods.EnableBackgroundExecution()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        ' Return the localized name of this function
        Get
            ' Also read by Execute as the tool name shown in progress and error dialogs and in the
            ' failure message.
            DisplayName = ResourceLoader.GetString(36410)
        End Get
    End Property

    Private ReadOnly Property pFullLnAdv() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        ' Return the full name of the tool
        Get
            pFullLnAdv = NameFactory.CreateToolName(95)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            HelpContext = 1105
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        ' Return the path of the tool's help file
        Get
            ' The resource text is appended straight to the application directory with no
            ' separator inserted, so it must begin with one itself.
            HelpFile = My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        ' Return the tool's metadata file
        Get
            MetadataFile = ResourceLoader.GetString(184787)
        End Get
    End Property

    Private ReadOnly Property FName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        ' Return the ESRI GP Tool Name
        Get
            FName = ResourceLoader.GetString(5490)
        End Get
    End Property

    Private ReadOnly Property pTGPDialogs() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        ' Not well documented: If you return nothing here, the GP dialog will be auto-created for you
        Get
            pTGPDialogs = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Return if the tool is licensed to execute this function
        IGPFunction_IsLicensed = KeyTable.proc_IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a fresh array on every read, in a fixed order that Validate and Execute depend on: 0
    ''' input polygon layer, 1 output feature class, 2 length, 3 direction field, 4 optional second
    ''' output.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        ' Define the parameters of this function
        Get

            Dim pParams As IArray
            Dim pParam As IGPParameterEdit
            Dim pFClassDomain As IGPFeatureClassDomain
            Dim pFieldDomain As IGPFieldDomain
            Dim pUID As UID
            pUID = New UID
            Try
                ' This identifier becomes the custom control of the direction-field parameter
                ' further down.
                pUID.Value = ResourceLoader.GetString(152444)

                pParams = New Array

                ' Input Polygon(s) (Analyze)
                pParam = New GPParameter
                pFClassDomain = New GPFeatureClassDomain
                ' Restricts the input layer to polygon geometry, so the framework rejects other
                ' shape types before Validate's own checks run.
                pFClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFClassDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(153949)
                ' The same resource string is passed to AddDependency on the field parameter, so
                ' the two must keep matching for the field list to be populated.
                pParam.Name = ResourceLoader.GetString(153976)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                ' Output Feature Class
                pParam = New GPParameter
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ResourceLoader.GetString(154003)
                pParam.Name = ResourceLoader.GetString(154044)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                ' Input Length
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(175764)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(175795)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                ' Input Direction Field
                pParam = New GPParameter
                pParam.DataType = New FieldType
                pFieldDomain = New GPFieldDomain
                ' Accepted direction fields are small integer, integer, string and object-ID
                ' fields.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeOID)
                pParam.Domain = pFieldDomain
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(161990)
                pParam.Enabled = True
                ' Ties the field picker to the input layer, so its choices come from that layer's
                ' fields.
                pParam.AddDependency(ResourceLoader.GetString(153976))
                pParam.Name = ResourceLoader.GetString(162011)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pUID
                pParams.Add(pParam)

                ' Second Output Feature Class (Optional)
                pParam = New GPParameter
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ResourceLoader.GetString(184856)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(184897)
                ' Optional; Execute treats blank text here as "no second output" and clears its
                ' extra-key flag.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParams.Add(pParam)

                ParameterInfo = pParams
            Catch
                ' Any failure while building yields Nothing, which makes Validate's loop over the
                ' definitions throw and land in its own Catch.
                ParameterInfo = Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's internal validation first, then walks every parameter in index order
    ''' and applies tool-specific rules. The order matters because the distance found for parameter
    ''' 0 is reused by the checks on parameter 2 within the same call. Output parameters get their
    ''' predicted schema packed back into them, so downstream tools see fields and shape type before
    ''' the tool runs.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        ' Purpose: Function Validate returns the GPMessages pointer of error/warning/info messages if the tool has
        ' been set to revalidate. Otherwise it will return the passed in messages pointer.
        ' Inputs: paramvalues - pointer to the array of parameters
        '			updateValues - indicates if the tool has been set to revalidate
        Dim pDistGetInput As Double
        Dim I As Integer
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pGPMessage As IGPMessage
        Dim pGPMessages As IGPMessages
        Dim pFC As IFeatureClass = Nothing
        pGPMessages = New GPMessages
        Dim pGPParam As IGPParameter
        Dim pEditParam As IGPParameter
        Try
            NativeMethods.pCheckCalls()
            ' Calling next line since Validate is called before Execute.
            If m_pArgArray Is Nothing Then m_pArgArray = ParameterInfo

            ' Call the default validate method
            pGPMessages = m_gpUtilities.InternalValidate(m_pArgArray, paramvalues, updateValues, True, envMgr)

            ' Check each parameter with specific rules
            For I = 0 To m_pArgArray.Count - 1
                pGPParam = m_pArgArray.Element(I)
                pEditParam = paramvalues.Element(I)
                m_pValue = m_gpUtilities.UnpackGPValue(pEditParam)
                pGPMessage = pGPMessages.GetMessage(I)

                ' Empty values skip every custom rule, so an unset optional second output or a
                ' blank length gets only the framework's own messages.
                If Not (m_pValue.IsEmpty) Then

                    Select Case I

                        Case 0  'Input Polygon
                            ' Only an existing input is measured; otherwise pDistGetInput stays 0,
                            ' which later turns off the ratio warnings on the length.
                            If m_gpUtilities.Exists(m_pValue) Then
                                Dim sLayerPath As String
                                sLayerPath = m_pValue.GetAsText
                                If sLayerPath.Contains(ResourceLoader.GetString(53818)) Then sLayerPath = PathNormalizer.GetInputNoneName(sLayerPath)
                                m_gpUtilities.DecodeFeatureLayer(m_pValue, pFeatureClass, Nothing)
                                ' Local to this call, so the distance must be recomputed on every
                                ' validation pass before case 2 can compare against it.
                                pDistGetInput = NativeMethods.pInquireAvgVertexDist(pFeatureClass)

                                Dim pParamToChange As IGPParameter
                                pParamToChange = paramvalues.Element(2)
                                ' The proposed length is written only while the user has not
                                ' edited that parameter, so a typed value is never replaced.
                                If Not pParamToChange.Altered Then
                                    Dim pGPValue As IGPValue
                                    pGPValue = m_gpUtilities.UnpackGPValue(pParamToChange)

                                    Dim pSetMessage As IGPMessage = pGPValue.SetAsText(pDistGetInput.ToString(ResourceLoader.GetString(176148)))
                                    m_gpUtilities.PackGPValue(pGPValue, pParamToChange)
                                    ' Re-running internal validation makes the messages reflect
                                    ' the new length; it replaces the whole messages collection
                                    ' built earlier.
                                    pGPMessages = m_gpUtilities.InternalValidate(m_pArgArray, paramvalues, updateValues, True, envMgr)
                                End If
                            End If
                        ' Predicts the output schema: clone the input fields, reshape them with a
                        ' helper chosen by the output location type, add missing fields, and pack
                        ' a polyline copy of the output value back into the parameter.
                        Case 1  'Output Polyline feature Class
                            'Check the Input Fields and Create the Output Polyline Feature Class
                            Dim sPathFullClassField As String
                            sPathFullClassField = m_pValue.GetAsText

                            If sPathFullClassField.Contains(ResourceLoader.GetString(53818)) Then sPathFullClassField = PathNormalizer.GetInputNoneName(sPathFullClassField)

                            Dim sGetBasePath As String
                            ' An empty result means no recognised location type, and the schema
                            ' prediction is skipped entirely with no message.
                            sGetBasePath = FieldHelper.pReturnPathNoFieldPt(sPathFullClassField)
                            If Not (sGetBasePath = "") Then

                                Dim pOPValue As IGPValue
                                Dim pParamToAlter As IGPParameter
                                pParamToAlter = paramvalues.Element(0)
                                pOPValue = m_gpUtilities.UnpackGPValue(pParamToAlter)
                                'Determine if Input is Valid...
                                Dim pTableInput As IDETable
                                pTableInput = m_gpUtilities.DecodeDETable(pOPValue)
                                ' If the input cannot be decoded, the loop stops here and no later
                                ' parameter is checked in this pass.
                                If pTableInput Is Nothing Then Exit For
                                Dim pInputChangeFeat As IDEFeatureClass
                                pInputChangeFeat = CType(pTableInput, IDEFeatureClass)
                                Dim pInputFieldsCh As IFieldsEdit
                                pInputFieldsCh = CType(pTableInput.Fields, IFieldsEdit)
                                Dim pCloneCh As IClone
                                pCloneCh = pInputFieldsCh
                                Dim pFCloneCh As IFieldsEdit
                                ' Works on a clone so the input's own field collection is never
                                ' altered by the edits that follow.
                                pFCloneCh = CType(pCloneCh.Clone, IFieldsEdit)
                                Dim pFECloneClass As IFields
                                pFECloneClass = Nothing
                                ' Three outcomes: one location type uses the no-add helper, two
                                ' others pass a name check and then use the add-if-connect helper,
                                ' and anything else is reported as an error on this parameter.
                                If sGetBasePath = ResourceLoader.GetString(62093) Then
                                    pFECloneClass = FieldHelper.pCreatePolylineTempNoAdd(CType(pFCloneCh, IFields), Nothing)
                                ElseIf sGetBasePath = ResourceLoader.GetString(66182) Or sGetBasePath = ResourceLoader.GetString(62112) Then
                                    Dim bNameValid As Boolean = True
                                    ' An invalid-name error is raised only when the check itself
                                    ' returns True and clears bNameValid; a False return lets the
                                    ' helper run anyway.
                                    If FieldHelper.bValGdbNameCheck(sPathFullClassField, bNameValid) Then
                                        If Not bNameValid Then
                                            ' Severity 2 replaces this parameter's message with an
                                            ' error, and the loop stops so no later parameter is
                                            ' checked.
                                            pGPMessages.ReplaceError(I, 2, pGPParam.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    pFECloneClass = FieldHelper.pCreatePolylineWithAddIfConnect(CType(pFCloneCh, IFields))
                                Else
                                    pGPMessages.ReplaceError(I, 2, pGPParam.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For
                                End If

                                ' When the helper returns Nothing, the plain clone from above is
                                ' kept as the schema.
                                If Not pFECloneClass Is Nothing Then
                                    pFCloneCh = CType(pFECloneClass, IFieldsEdit)
                                End If

                                'Add the three extra fields if they are missing
                                Dim lFieldIdx As Long
                                Dim pNewField As IFieldEdit
                                ' FindField returns -1 for a missing name; each of the three extra
                                ' fields is added only then, so a name already on the input is
                                ' reused with its existing type.
                                lFieldIdx = pFCloneCh.FindField(ResourceLoader.GetString(64580))
                                If lFieldIdx = -1 Then
                                    pNewField = New Field
                                    pNewField.Name_2 = ResourceLoader.GetString(64580)
                                    pNewField.Type_2 = esriFieldType.esriFieldTypeInteger
                                    pFCloneCh.AddField(pNewField)
                                End If
                                lFieldIdx = pFCloneCh.FindField(ResourceLoader.GetString(110548))
                                If lFieldIdx = -1 Then
                                    pNewField = New Field
                                    pNewField.Name_2 = ResourceLoader.GetString(110548)
                                    pNewField.Type_2 = esriFieldType.esriFieldTypeString
                                    pFCloneCh.AddField(pNewField)
                                End If
                                lFieldIdx = pFCloneCh.FindField(ResourceLoader.GetString(110563))
                                If lFieldIdx = -1 Then
                                    pNewField = New Field
                                    pNewField.Name_2 = ResourceLoader.GetString(110563)
                                    pNewField.Type_2 = esriFieldType.esriFieldTypeString
                                    pFCloneCh.AddField(pNewField)
                                End If

                                Dim pPLClone As IClone
                                ' Cloning the output value means the packed object is new,
                                ' carrying polyline shape type and the predicted fields without
                                ' touching the value read above.
                                pPLClone = m_pValue
                                Dim polylineFeaturesCl As IGPValue
                                polylineFeaturesCl = CType(pPLClone.Clone, IGPValue)
                                Dim pFeatClassCl As IDEFeatureClass
                                pFeatClassCl = CType(polylineFeaturesCl, IDEFeatureClass)
                                pFeatClassCl.ShapeType = esriGeometryType.esriGeometryPolyline
                                Dim pTableInputCl As IDETable
                                pTableInputCl = CType(pFeatClassCl, IDETable)

                                pTableInputCl.Fields = pFCloneCh
                                polylineFeaturesCl = CType(pTableInputCl, IGPValue)

                                m_gpUtilities.PackGPValue(polylineFeaturesCl, pEditParam)

                            End If
                        ' Checks the length in priority order; only the first matching branch
                        ' reports. With a distance of 2: -1 gives an error, 0 a warning, 250000
                        ' (over 200000) the first large warning, 0.01 (under 0.02) the small
                        ' warning, and 5000 (over 2000) the second large warning. A value above
                        ' both large thresholds gets only the first. Non-numeric text makes the
                        ' conversion throw, which the outer Catch reports as an error.
                        Case 2
                            'Input Length
                            If CType(m_pValue.GetAsText(), Double) < 0 Then
                                pGPMessages.ReplaceError(I, 2, pGPParam.DisplayName & ResourceLoader.GetString(153445))
                            ElseIf CType(m_pValue.GetAsText(), Double) = 0 Then
                                pGPMessages.ReplaceWarning(I, ResourceLoader.GetString(176155))
                            ElseIf CType(m_pValue.GetAsText(), Double) > pDistGetInput * 100000 And pDistGetInput <> 0 Then
                                pGPMessages.ReplaceWarning(I, ResourceLoader.GetString(176282))
                            ElseIf CType(m_pValue.GetAsText(), Double) < pDistGetInput / 100 And pDistGetInput <> 0 Then
                                pGPMessages.ReplaceWarning(I, ResourceLoader.GetString(176444))
                            ElseIf CType(m_pValue.GetAsText(), Double) > pDistGetInput * 1000 And pDistGetInput <> 0 Then
                                pGPMessages.ReplaceWarning(I, ResourceLoader.GetString(176602))
                            End If
                        ' No custom rule; the field domain and internal validation alone govern
                        ' this parameter.
                        Case 3
                            'Input Direction Field
                        Case 4
                            'Second Output Feature Class
                            Dim sPathNoFieldPt As String
                            ' Mirrors the output schema prediction above, but adds only the
                            ' integer key field and marks the predicted class as points.
                            sPathNoFieldPt = m_pValue.GetAsText
                            If sPathNoFieldPt.Contains(ResourceLoader.GetString(53818)) Then sPathNoFieldPt = PathNormalizer.GetInputNoneName(sPathNoFieldPt)
                            Dim sRetPath As String
                            sRetPath = FieldHelper.pReturnPathNoFieldPt(sPathNoFieldPt)
                            If Not (sRetPath = "") Then
                                'Determine if Input is Valid...
                                Dim pOPValue As IGPValue
                                Dim pParamToAlter As IGPParameter
                                pParamToAlter = paramvalues.Element(0)
                                pOPValue = m_gpUtilities.UnpackGPValue(pParamToAlter)
                                Dim pTableInput As IDETable
                                pTableInput = m_gpUtilities.DecodeDETable(pOPValue)
                                ' As in case 1, an undecodable input ends the loop for this pass.
                                If pTableInput Is Nothing Then Exit For
                                Dim pInputFields As IFieldsEdit
                                pInputFields = CType(pTableInput.Fields, IFieldsEdit)
                                Dim pClone As IClone
                                pClone = pInputFields
                                Dim pFClone As IFieldsEdit
                                pFClone = CType(pClone.Clone, IFieldsEdit)
                                Dim pFECloneClass As IFields
                                pFECloneClass = Nothing
                                If sRetPath = ResourceLoader.GetString(62093) Then
                                    pFECloneClass = FieldHelper.pCreatePolylineTempNoAdd(CType(pFClone, IFields), Nothing)
                                ElseIf sRetPath = ResourceLoader.GetString(66182) Or sRetPath = ResourceLoader.GetString(62112) Then
                                    Dim bNameValid As Boolean = True
                                    If FieldHelper.bValGdbNameCheck(sPathNoFieldPt, bNameValid) Then
                                        If Not bNameValid Then
                                            pGPMessages.ReplaceError(I, 2, pGPParam.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    pFECloneClass = FieldHelper.pCreatePolylineWithAddIfConnect(CType(pFClone, IFields))
                                Else
                                    pGPMessages.ReplaceError(I, 2, pGPParam.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For
                                End If

                                If Not pFECloneClass Is Nothing Then
                                    pFClone = CType(pFECloneClass, IFieldsEdit)
                                End If

                                'Add the extra key field if it is missing
                                Dim lFieldIdx As Long
                                Dim pNewField As IFieldEdit
                                lFieldIdx = pFClone.FindField(ResourceLoader.GetString(64580))
                                If lFieldIdx = -1 Then
                                    pNewField = New Field
                                    pNewField.Name_2 = ResourceLoader.GetString(64580)
                                    pNewField.Type_2 = esriFieldType.esriFieldTypeInteger
                                    pFClone.AddField(pNewField)
                                End If

                                Dim pPLClone As IClone
                                pPLClone = m_pValue
                                Dim polylineFeaturesCl As IGPValue
                                polylineFeaturesCl = CType(pPLClone.Clone, IGPValue)
                                Dim pFeatClassCl As IDEFeatureClass
                                pFeatClassCl = CType(polylineFeaturesCl, IDEFeatureClass)
                                ' The second output is described as point features, unlike the
                                ' polyline main output.
                                pFeatClassCl.ShapeType = esriGeometryType.esriGeometryPoint
                                Dim pTableInputCl As IDETable
                                pTableInputCl = CType(pFeatClassCl, IDETable)
                                pTableInputCl.Fields = pFClone
                                polylineFeaturesCl = CType(pFeatClassCl, IGPValue)
                                m_gpUtilities.PackGPValue(polylineFeaturesCl, pEditParam)
                            End If
                    End Select
                End If
            Next I
            ' Returns the messages collected, including any replaced by the re-validation after
            ' setting the length.
            IGPFunction_Validate = pGPMessages
        Catch
            ' Any exception adds a generic error carrying Err.Description and returns whatever
            ' messages were gathered before it.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            IGPFunction_Validate = pGPMessages
        End Try
    End Function

#End Region

#Region "IGPFunction Methods"

    ''' <summary>
    ''' Reads all five parameters by index, resolves overwrite of both outputs, checks licensing and
    ''' only then deletes old outputs. It then runs the conversion between dialog calls that report
    ''' progress, failure or success.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, _
    ByVal trackcancel As ITrackCancel, _
    ByVal envMgr As IGPEnvironmentManager, _
    ByVal message As IGPMessages) Implements IGPFunction.Execute
        ' Becomes True only when the second output text is non-blank; the generalizer receives it
        ' alongside that text.
        Dim bExtraKey As Boolean
        Dim myDistValue As Double
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim bDialogShown As Boolean = False

        Try
            ' Get variables from paramvalues
            Dim m_pArgArray As IArray = paramvalues

            ' Get the input features for processing
            Dim ETPolygonToPolylineAdvancedOutput As IFeatureClass
            ' The local m_pArgArray declared above shadows the field, so Execute works only from
            ' the values passed in and does not need Validate to have run.
            Dim pVarToConvert As IGPParameter = m_pArgArray.Element(0)
            m_pValue = pVarToConvert.Value
            Dim bRet As Boolean
            ' Parameters bound to variables are unpacked to their underlying value before
            ' decoding.
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_gpUtilities.UnpackGPValue(m_pValue)
            ' In practice we already know it is a FC, so open it directly
            m_gpUtilities.DecodeFeatureLayer(m_pValue, pFeatureClass, Nothing)

            pVarToConvert = m_pArgArray.Element(1)
            m_pValue = pVarToConvert.Value

            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_gpUtilities.UnpackGPValue(m_pValue)
            Dim pStrInput As String
            pStrInput = m_pValue.GetAsText

            Dim gpEnvMgr As IGeoProcessorSettings
            gpEnvMgr = envMgr
            ' An existing output is deleted only under the overwrite setting, once the checks
            ' below have passed. Otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output without the overwrite setting stops the run with an error before
            ' any license check or deletion.
            If m_gpUtilities.Exists(m_pValue) Then
                If gpEnvMgr.OverwriteOutput = True Then
                    pOutVal = m_pValue
                Else
                    message.AddError(2, pStrInput & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ' Input Length Parameter
            pVarToConvert = m_pArgArray.Element(2)
            m_pValue = pVarToConvert.Value

            ' Non-numeric text makes the conversion below throw, which the Catch reports as an
            ' error.
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_gpUtilities.UnpackGPValue(m_pValue)
            ' Get the value as double
            myDistValue = CType(m_pValue.GetAsText, Double)

            pVarToConvert = m_pArgArray.Element(3)
            m_pValue = pVarToConvert.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_gpUtilities.UnpackGPValue(m_pValue)
            Dim sFieldSel As String
            ' The selected field is passed on by name as text.
            sFieldSel = m_pValue.GetAsText

            ' Get the second output name from the parameters
            pVarToConvert = m_pArgArray.Element(4)
            m_pValue = pVarToConvert.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_gpUtilities.UnpackGPValue(m_pValue)
            Dim pSFOutput As String
            pSFOutput = m_pValue.GetAsText()

            ' Whitespace-only text counts as blank here, thanks to Trim.
            If Len(Trim(pSFOutput)) = 0 Then
                bExtraKey = False
            Else
                bExtraKey = True
            End If


            Dim pOutVal2 As IGPValue = Nothing
            ' The same overwrite rule applies to the second output; its value is deleted later
            ' only if it was found to exist.
            If m_gpUtilities.Exists(m_pValue) Then
                If gpEnvMgr.OverwriteOutput = True Then
                    pOutVal2 = m_pValue
                Else
                    message.AddError(2, pSFOutput & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ' Now Execute Functionality...
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                ' On failure a license message is shown and the run returns without adding any
                ' error to the messages.
                bRet = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' A second license gate; it also returns silently after showing the message.
            If Not KeyTable.IsToolLicensed(KeyTable.GetLicenseLevel()) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion is deferred until every check has passed, so a rejected run leaves existing
            ' outputs in place and logs a warning per deleted output.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pStrInput & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If
            If pOutVal2 IsNot Nothing Then
                message.AddWarning(pSFOutput & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal2)
            End If

            Dim pOTable As IFeatureClass
            pOTable = Nothing
            Dim myActivity As String
            Dim myToolName As String
            Dim strDialogName As String
            Dim bIsEnabled As Boolean
            Dim bDialogEnabled As Boolean
            myActivity = ResourceLoader.GetString(155425)
            myToolName = DisplayName
            strDialogName = ResourceLoader.GetString(155480)
            bIsEnabled = True

            ' Opens the progress dialog; bDialogShown tells the Catch that it must be closed.
            bDialogEnabled = DialogHelper.xReturnErrorDialog(strDialogName, myToolName, bIsEnabled)
            bDialogShown = True

            ' The generalizer receives the output path text rather than the value object; its
            ' return is only tested for Nothing, and pOTable starts as Nothing.
            ETPolygonToPolylineAdvancedOutput = PolygonGeneralizer.prProcConvertPolygonToPolylineAdv(pFeatureClass, pStrInput, myDistValue, sFieldSel, bExtraKey, pSFOutput, pOTable)
            ' A Nothing result is treated as failure: an error is added, the failure dialog is
            ' shown and the dialog is closed.
            If ETPolygonToPolylineAdvancedOutput Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & myToolName & myActivity)
                DialogHelper.xReturnErrorDialog(ResourceLoader.GetString(54021), myToolName, True)
                bDialogEnabled = DialogHelper.xReturnErrorDialog(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' Success path: shows the completion state, then closes the dialog with the same
            ' closing call as the failure path.
            bDialogEnabled = DialogHelper.xReturnErrorDialog(ResourceLoader.GetString(54127), myToolName, True)
            bDialogEnabled = DialogHelper.xReturnErrorDialog(ResourceLoader.GetString(54036), "", False)

        Catch
            ' Any exception adds an error with Err.Description; the dialog is closed only if it
            ' was already opened.
            message.AddError(2, ResourceLoader.GetString(184938) & Err.Description)
            If bDialogShown Then DialogHelper.xReturnErrorDialog(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

#End Region

End Class
End Namespace
