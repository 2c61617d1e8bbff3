' Defines a geoprocessing tool that reads a polyline or polygon feature layer and writes a new
' feature class through FeatureClassBuilder2.Compute_Inverse, driven by a unit choice, a direction
' mode, two optional small integers and two flags. ParameterInfo declares eight parameters in a
' fixed order, and both Validate and Execute read values purely by position 0 to 7, so that order
' must stay the same in all three places. Validate caches the definitions, runs the shared
' validation, and for a named output builds its schema from the input's fields plus extra fields
' with a polyline shape. Execute unpacks each value, checks the output's existence and overwrite
' setting, checks licensing, deletes an existing output, and records history entries before and
' after the compute call.
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANCogoInverse
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Parameter definitions, built once on the first Validate and then reused. Execute declares a
    ''' local of the same name for its run's values, so this field is not read there.
    ''' </summary>
    Private gpSrcArray As IArray
    ''' <summary>
    ''' Shared helper for validation, packing, unpacking, existence checks and deletion. It is
    ''' created in the constructor, so every member can rely on it being set.
    ''' </summary>
    Private m_pUtils As GPUtilities
    ''' <summary>
    ''' Scratch value overwritten at each loop step in Validate and at each parameter read in
    ''' Execute. Each use assigns it before reading it, so nothing carries over between calls.
    ''' </summary>
    Private gpValue As IGPValue

    Public Sub New()
        m_pUtils = New GPUtilities
    End Sub

#Region "IGPFunction Members"
    ''' <summary>
    ''' The getter asks the native side each time. The setter discards the value, so the host cannot
    ''' change the answer.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.GetCanRunInBackground()
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ' GP PROPERTIES
    Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            ' Execute also uses this text as the tool name in its history entries.
            Return ResourceLoader.GetString(14804)
        End Get
    End Property
    Private ReadOnly Property FullName As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(23), IName)
        End Get
    End Property
    Private ReadOnly Property HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1020
        End Get
    End Property
    Private ReadOnly Property HelpFile As String Implements IGPFunction.HelpFile
        Get
            ' The application directory and the resource text are joined with no separator added,
            ' so any separator must come from the resource text.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(160356)
        End Get
    End Property
    Private ReadOnly Property Name As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2862)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the host to show its default parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a new array on every call, in this order: 0 input layer, 1 output feature class, 2
    ''' unit choice, 3 direction mode, 4 and 5 optional integers from 0 to 8, and 6 and 7 optional
    ''' flags. Any exception here returns Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim pParamArr As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParameter As IGPParameterEdit
                pParameter = New GPParameter
                Dim pInFClassDomain As IGPDomain
                Dim pFClassDomain As IGPFeatureClassDomain
                pFClassDomain = New GPFeatureClassDomain
                ' Only polyline and polygon feature classes are accepted as input.
                pFClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pFClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                Dim pIGPLayerType As IGPDataType
                pIGPLayerType = New GPFeatureLayerType
                pInFClassDomain = pFClassDomain
                With pParameter
                    .DataType = pIGPLayerType
                    .Domain = pInFClassDomain
                    .Value = New GPFeatureLayer
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(153949)
                    .Name = ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamArr.Add(pParameter)
                ' The output starts as an empty feature class value. Validate fills in its shape
                ' and fields once a path is given.
                pParameter = New GPParameter
                With pParameter
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(154044)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamArr.Add(pParameter)
                pParameter = New GPParameter
                With pParameter
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160397)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160426)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' Each code uses the same string as both name and value, so Execute's
                    ' GetAsText hands the chosen text straight to the compute call. This parameter
                    ' has four choices.
                    Dim pCoded As IGPCodedValueDomain
                    pCoded = New GPCodedValueDomain
                    pCoded.AddStringCode(ResourceLoader.GetString(63217), ResourceLoader.GetString(63217))
                    pCoded.AddStringCode(ResourceLoader.GetString(63242), ResourceLoader.GetString(63242))
                    pCoded.AddStringCode(ResourceLoader.GetString(63267), ResourceLoader.GetString(63267))
                    pCoded.AddStringCode(ResourceLoader.GetString(63278), ResourceLoader.GetString(63278))
                    .Domain = pCoded
                End With
                pParamArr.Add(pParameter)
                pParameter = New GPParameter
                With pParameter
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160455)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160484)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' Same pattern as the unit choice, with five direction choices.
                    Dim pCoded As IGPCodedValueDomain
                    pCoded = New GPCodedValueDomain
                    pCoded.AddStringCode(ResourceLoader.GetString(63324), ResourceLoader.GetString(63324))
                    pCoded.AddStringCode(ResourceLoader.GetString(63329), ResourceLoader.GetString(63329))
                    pCoded.AddStringCode(ResourceLoader.GetString(63309), ResourceLoader.GetString(63309))
                    pCoded.AddStringCode(ResourceLoader.GetString(63336), ResourceLoader.GetString(63336))
                    pCoded.AddStringCode(ResourceLoader.GetString(63353), ResourceLoader.GetString(63353))
                    .Domain = pCoded
                End With
                pParamArr.Add(pParameter)
                pParameter = New GPParameter
                With pParameter
                    .DataType = New GPLongType
                    .Value = New GPLong
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160513)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160626)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    ' The range is 0 to 8, both ends inclusive, and empty is allowed. When it is
                    ' empty, Execute substitutes 2.
                    Dim pNumDomain As IGPNumericDomain
                    pNumDomain = New GPNumericDomain
                    pNumDomain.AllowEmpty = True
                    pNumDomain.LowLimit = 0
                    pNumDomain.LowLimitInclusive = True
                    pNumDomain.SetHighLimit(True, 8.0)
                    .Domain = pNumDomain
                End With
                pParamArr.Add(pParameter)
                pParameter = New GPParameter
                With pParameter
                    .DataType = New GPLongType
                    .Value = New GPLong
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160659)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160774)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    ' Same 0 to 8 inclusive range as the previous parameter. Empty again becomes 2
                    ' in Execute.
                    Dim pNumDomain As IGPNumericDomain
                    pNumDomain = New GPNumericDomain
                    pNumDomain.AllowEmpty = True
                    pNumDomain.LowLimit = 0
                    pNumDomain.LowLimitInclusive = True
                    pNumDomain.SetHighLimit(True, 8.0)
                    .Domain = pNumDomain
                End With
                pParamArr.Add(pParameter)
                pParameter = New GPParameter
                With pParameter
                    ' Parameters 6 and 7 become bApplyDomainF and bApplyDomainS in Execute, in
                    ' that order.
                    .DataType = New GPBooleanType
                    .Value = New GPBoolean
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160809)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160860)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                pParamArr.Add(pParameter)
                pParameter = New GPParameter
                With pParameter
                    .DataType = New GPBooleanType
                    .Value = New GPBoolean
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160911)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160946)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                pParamArr.Add(pParameter)
                Return pParamArr
            Catch
                ' Any failure while building yields Nothing rather than a partial array.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the shared validation first, then walks the parameters by index. Only the output at
    ''' index 1 gets extra work: its schema is rebuilt from the input. The collected messages are
    ''' returned instead of an exception being raised.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pGPMessages As IGPMessages
        pGPMessages = New GPMessages
        Dim pInGPParam As IGPParameter
        Dim pOutGPParam As IGPParameter
        Dim pInGPValue As IGPValue
        Dim strError As String = String.Empty
        Dim pMsg As IGPMessage
        Try
            NativeMethods.ResetToolSession()
            ' Definitions are built lazily, so the first validation pays for ParameterInfo and
            ' later ones reuse it.
            If gpSrcArray Is Nothing Then gpSrcArray = ParameterInfo
            ' The loop below reads message i and value i for definition i. It relies on
            ' InternalValidate keeping one message per parameter in the same order.
            pGPMessages = m_pUtils.InternalValidate(gpSrcArray, paramvalues, updateValues, True, envMgr)
            For i As Integer = 0 To gpSrcArray.Count - 1 Step 1
                pInGPParam = gpSrcArray.Element(i)
                pOutGPParam = paramvalues.Element(i)
                gpValue = m_pUtils.UnpackGPValue(pOutGPParam)
                pMsg = pGPMessages.GetMessage(i)
                ' Empty values are skipped, so no schema is derived until the output has a path.
                If Not gpValue.IsEmpty Then
                    Select Case i
                        Case 0  ' Input Feature Layer
                            If m_pUtils.Exists(gpValue) Then
                                Dim strPath As String = gpValue.GetAsText
                                If strPath.Contains(ResourceLoader.GetString(53818)) Then strPath = PathNormalizer.Normalize(strPath)
                            End If
                        Case 1    ' Output Feature Class
                            ' The output's text is normalized only when it contains the marker
                            ' string, before its kind is looked up.
                            Dim strDesc As String = gpValue.GetAsText
                            If strDesc.Contains(ResourceLoader.GetString(53818)) Then strDesc = PathNormalizer.Normalize(strDesc)
                            ' The kind name picks how the base fields are built. An empty name
                            ' skips schema derivation entirely.
                            Dim strName As String = FieldHelper.GetCoordinateInfoName(strDesc)
                            If strName <> String.Empty Then
                                Dim pInputFClass = paramvalues.Element(0)
                                Dim pInvalGPValue = m_pUtils.UnpackGPValue(pInputFClass)
                                Dim pInvalIDETable = m_pUtils.DecodeDETable(pInvalGPValue)
                                ' If the input cannot be decoded as a table, the loop stops and
                                ' the messages gathered so far are returned.
                                If pInvalIDETable Is Nothing Then
                                    Exit For
                                Else
                                    Dim pInvalIDEFClass As IDEFeatureClass
                                    pInvalIDEFClass = pInvalIDETable
                                    Dim pFlds As IFieldsEdit
                                    pFlds = pInvalIDETable.Fields
                                    Dim pInvalIClone As IClone
                                    pInvalIClone = pFlds
                                    Dim pOutFlds As IFieldsEdit
                                    ' Edits go to a clone of the input's fields, so the input's
                                    ' own field set is left unchanged.
                                    pOutFlds = pInvalIClone.Clone
                                    Dim spFields As IFields
                                    spFields = Nothing
                                    ' First kind: the cloned fields pass through
                                    ' GetShapefile_XYAddBearingDistance.
                                    If strName = ResourceLoader.GetString(62093) Then
                                        spFields = FieldHelper.GetShapefile_XYAddBearingDistance(CType(pOutFlds, IFields), Nothing)
                                    ElseIf strName = ResourceLoader.GetString(66182) Or strName = ResourceLoader.GetString(62112) Then
                                        Dim bAdded As Boolean = True
                                        If FieldHelper.GetMapLayer(strDesc, bAdded) Then
                                            If Not bAdded Then
                                                pGPMessages.ReplaceError(i, 2, pInGPParam.DisplayName & ResourceLoader.GetString(155214))
                                                Exit For
                                            End If
                                        End If
                                        ' For these two kinds the base fields come from
                                        ' GetShapefile_XYFields instead.
                                        spFields = FieldHelper.GetShapefile_XYFields(CType(pOutFlds, IFields))
                                    Else
                                        ' Any other non-empty kind is rejected as an error on the
                                        ' output, and the loop stops.
                                        pGPMessages.ReplaceError(i, 2, pInGPParam.DisplayName & ResourceLoader.GetString(155366))
                                        Exit For
                                    End If
                                    ' A Nothing from a helper keeps the cloned input fields
                                    ' unchanged.
                                    If Not spFields Is Nothing Then pOutFlds = spFields

                                    ' Each of the seven blocks adds its field only if no field of
                                    ' that name exists, so repeated validation never duplicates
                                    ' fields. The order of additions is one string field, five
                                    ' double fields, then another string field.
                                    Dim idx As Long = pOutFlds.FindField(ResourceLoader.GetString(86135))
                                    If idx = -1 Then
                                        Dim fieldEdit As IFieldEdit
                                        fieldEdit = New Field
                                        fieldEdit.Name_2 = ResourceLoader.GetString(86135)
                                        fieldEdit.Type_2 = esriFieldType.esriFieldTypeString
                                        pOutFlds.AddField(fieldEdit)
                                    End If
                                    idx = pOutFlds.FindField(ResourceLoader.GetString(86154))
                                    If idx = -1 Then
                                        Dim fieldEdit As IFieldEdit
                                        fieldEdit = New Field
                                        fieldEdit.Name_2 = ResourceLoader.GetString(86154)
                                        fieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble
                                        pOutFlds.AddField(fieldEdit)
                                    End If

                                    idx = pOutFlds.FindField(ResourceLoader.GetString(86171))
                                    If idx = -1 Then
                                        Dim fieldEdit As IFieldEdit
                                        fieldEdit = New Field
                                        fieldEdit.Name_2 = ResourceLoader.GetString(86171)
                                        fieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble
                                        pOutFlds.AddField(fieldEdit)
                                    End If

                                    idx = pOutFlds.FindField(ResourceLoader.GetString(86182))
                                    If idx = -1 Then
                                        Dim fieldEdit As IFieldEdit
                                        fieldEdit = New Field
                                        fieldEdit.Name_2 = ResourceLoader.GetString(86182)
                                        fieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble
                                        pOutFlds.AddField(fieldEdit)
                                    End If

                                    idx = pOutFlds.FindField(ResourceLoader.GetString(86195))
                                    If idx = -1 Then
                                        Dim fieldEdit As IFieldEdit
                                        fieldEdit = New Field
                                        fieldEdit.Name_2 = ResourceLoader.GetString(86195)
                                        fieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble
                                        pOutFlds.AddField(fieldEdit)
                                    End If
                                    idx = pOutFlds.FindField(ResourceLoader.GetString(86210))
                                    If idx = -1 Then
                                        Dim fieldEdit As IFieldEdit
                                        fieldEdit = New Field
                                        fieldEdit.Name_2 = ResourceLoader.GetString(86210)
                                        fieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble
                                        pOutFlds.AddField(fieldEdit)
                                    End If
                                    idx = pOutFlds.FindField(ResourceLoader.GetString(57685))
                                    If idx = -1 Then
                                        Dim fieldEdit As IFieldEdit
                                        fieldEdit = New Field
                                        fieldEdit.Name_2 = ResourceLoader.GetString(57685)
                                        fieldEdit.Type_2 = esriFieldType.esriFieldTypeString
                                        pOutFlds.AddField(fieldEdit)
                                    End If
                                    ' Example: a polygon input with fields OID, Shape and Name
                                    ' gets an output schema of those three fields plus the seven
                                    ' added ones, with the shape set to polyline even though the
                                    ' input was polygon.
                                    pInvalIClone = gpValue
                                    pInGPValue = pInvalIClone.Clone
                                    pInvalIDEFClass = pInGPValue
                                    pInvalIDEFClass.ShapeType = esriGeometryType.esriGeometryPolyline
                                    pInvalIDETable = pInvalIDEFClass
                                    pInvalIDETable.Fields = pOutFlds
                                    pInGPValue = pInvalIDETable
                                    ' Packing the edited clone back into the output parameter is
                                    ' what lets the host see the derived schema.
                                    m_pUtils.PackGPValue(pInGPValue, pOutGPParam)
                                End If
                            End If
                        ' Parameters 2 to 7 get no checks beyond InternalValidate.
                        Case 2  ' SurveyMeasureUnit
                        Case 3  ' SurveyDirectionMode
                        Case 4
                        Case 5
                        Case 6
                        Case 7
                    End Select
                End If
            Next
            IGPFunction_Validate = pGPMessages
        Catch ex As Exception
            ' Any exception becomes an error message, with Err.Description wrapped between two
            ' resource strings.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pGPMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the eight values in definition order, then runs the checks, then the compute call,
    ''' with history entries recorded around it. All failures are reported through message rather
    ''' than thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim bApplyDomainF, bApplyDomainS As Boolean
        Dim index, length As Integer
        Dim inFClass As IFeatureClass = Nothing
        Dim outFClass As IFeatureClass = Nothing
        Dim gpBool As IGPBoolean
        Dim gpParam As IGPParameter
        Dim bProgressOpen As Boolean = False
        Try
            ' From here on a local gpSrcArray holds this run's values; the field keeps the parameter
            ' definitions.
            Dim gpSrcArray As IArray = paramvalues
            gpParam = gpSrcArray.Element(0)
            gpValue = gpParam.Value
            ' A value may arrive wrapped as a variable. It is unpacked before use, and the same
            ' step repeats for every parameter.
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            ' inFClass is filled in by this call.
            m_pUtils.DecodeFeatureLayer(gpValue, inFClass, Nothing)

            gpParam = gpSrcArray.Element(1)
            gpValue = gpParam.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            Dim outPath As String = gpValue.GetAsText
            Dim pGPSettings As IGeoProcessorSettings
            pGPSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here, not deleted. Without the overwrite
            ' setting the run ends with an error before any other work.
            If m_pUtils.Exists(gpValue) Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = gpValue
                Else
                    message.AddError(2, outPath & ResourceLoader.GetString(153605))
                    Return
                End If
            End If

            gpParam = gpSrcArray.Element(2)
            gpValue = gpParam.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            Dim surveyMeasure As String = gpValue.GetAsText

            gpParam = gpSrcArray.Element(3)
            gpValue = gpParam.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            Dim direction As String = gpValue.GetAsText

            gpParam = gpSrcArray.Element(4)
            gpValue = gpParam.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            ' Empty text becomes 2. Otherwise the text is converted, so "3" gives 3.
            If Len(gpValue.GetAsText) = 0 Then
                index = 2
            Else
                index = CType(gpValue.GetAsText, Integer)
            End If

            gpParam = gpSrcArray.Element(5)
            gpValue = gpParam.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            ' Same rule for the second integer: empty becomes 2.
            If Len(gpValue.GetAsText) = 0 Then
                length = 2
            Else
                length = CType(gpValue.GetAsText, Integer)
            End If

            gpParam = gpSrcArray.Element(6)
            gpValue = gpParam.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            gpBool = gpValue
            bApplyDomainF = gpBool.Value

            gpParam = gpSrcArray.Element(7)
            gpValue = gpParam.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = m_pUtils.UnpackGPValue(gpValue)
            gpBool = gpValue
            bApplyDomainS = gpBool.Value

            ' The run stops unless twice entry 5 plus entry 2 plus entry 9 of LookupTables.Offsets
            ' equals 10. In that case a message is shown natively and nothing is added to message.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) = 10 Then
                Dim bGo As Boolean = NativeMethods.StartMessage(ResourceLoader.GetString(148))
                Return
            End If
            ' The extension must also be enabled. Failing this also returns through a native
            ' message only.
            If Not KeyTable.ExtensionEnabled(KeyTable.GetExtension()) Then
                Dim bGo As Boolean = NativeMethods.StartMessage(ResourceLoader.GetString(148))
                Return
            End If

            ' Deletion happens only after both checks pass, so a refused run leaves an existing
            ' output untouched.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outPath & ResourceLoader.GetString(153542))
                m_pUtils.Delete(pOutVal)
            End If

            Dim strCalledBy = ResourceLoader.GetString(155425)
            Dim strTool = DisplayName
            Dim strKeyQuery = ResourceLoader.GetString(155480)
            Dim bstrAdded As Boolean = True
            ' The opening history entry is recorded before the compute call. Setting bProgressOpen
            ' tells the exception handler to issue the same clearing call that the normal paths
            ' end with.
            Dim bLogged As Boolean = DialogHelper.AddToHistoryDB(strKeyQuery, strTool, bstrAdded)
            bProgressOpen = True

            ' All parameter values are passed through here. A Nothing result is treated as
            ' failure.
            outFClass = FeatureClassBuilder2.Compute_Inverse(inFClass, outPath, bApplyDomainF, bApplyDomainS, surveyMeasure, direction, index, length)
            If outFClass Is Nothing Then
                ' On failure the code reports an error naming the tool, records a failure entry
                ' under the tool name, then clears using an empty ID.
                message.AddError(2, ResourceLoader.GetString(153836) & strTool & strCalledBy)
                strKeyQuery = ResourceLoader.GetString(54021)
                bstrAdded = True
                DialogHelper.AddToHistoryDB(strKeyQuery, strTool, bstrAdded)

                strKeyQuery = ResourceLoader.GetString(54036)
                Dim strID As String = ""
                bstrAdded = False
                Dim bCleared As Boolean = DialogHelper.AddToHistoryDB(strKeyQuery, strID, bstrAdded)
                Return
            Else
                ' On success the code records a saved entry under the tool name, then issues the
                ' same clearing call as on failure.
                strKeyQuery = ResourceLoader.GetString(54127)
                bstrAdded = True
                Dim bSaved As Boolean = DialogHelper.AddToHistoryDB(strKeyQuery, strTool, bstrAdded)
                strKeyQuery = ResourceLoader.GetString(54036)
                Dim strID As String = ""
                bstrAdded = False
                Dim bCleared As Boolean = DialogHelper.AddToHistoryDB(strKeyQuery, strID, bstrAdded)
            End If
        Catch ex As Exception
            ' Exceptions are reported with Err.Description. Clearing happens only if the opening
            ' history entry was already recorded.
            message.AddError(2, ResourceLoader.GetString(160981) & Err.Description)
            If bProgressOpen Then DialogHelper.AddToHistoryDB(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

#End Region

End Class
End Namespace
