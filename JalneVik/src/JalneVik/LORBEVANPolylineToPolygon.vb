' Exposes a geoprocessing tool that turns a polyline feature layer into a new polygon feature
' class, with an optional feather distance. The framework reads ParameterInfo for the four
' parameters, calls Validate while the dialog is edited, and calls Execute for the run. Validate
' and Execute both index the parameter array by the same fixed positions, 0 to 3. Validate builds
' the output schema from the input fields, converted according to the output workspace type, and
' packs it back into the output parameter. Execute unpacks the values, runs two checks that can
' stop it with a message, removes an existing output when overwriting is allowed, and hands the
' work to FeatureClassBuilder2.PolylineToPolygon while reporting progress to the scriptbar.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
Public Class LORBEVANPolylineToPolygon
    Implements IGPFunction, IGPToolBackground

	''' <summary>
	''' Each read asks NativeMethods.IsBackgroundEnabled again. The setter stores nothing, so an
	''' assigned value never changes what the getter returns.
	''' </summary>
	Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
		Get
			Return NativeMethods.IsBackgroundEnabled()
		End Get
		Set(value As Boolean)

		End Set
	End Property

	''' <summary>
	''' Holds the most recently unpacked parameter value. Validate and Execute both overwrite it, so
	''' its content only has meaning within the current call.
	''' </summary>
	Private m_dvWork As IGPValue
    ''' <summary>
    ''' Parameter definitions, built on first use by Validate. They serve as the reference list for
    ''' InternalValidate and as the bound of the per-parameter loop.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_gpUtilities As IGPUtilities

    Public Sub New()
        ' One GPUtilities instance serves every unpack, pack, decode, exists and delete call in
        ' this class.
        m_gpUtilities = New GPUtilities()
    End Sub

    Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(26134)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
        Get
            Dim nameId As Integer = 70
            Return CType(NameFactory.CreateName(nameId), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1028
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
        Get
            Return (AppServices.ApplicationInstance.Info.DirectoryPath + ResourceLoader.GetString(127195))
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(163539)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(4339)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo

        Get
            Try
                ' A new list is built on every read. The position of each parameter (0 input
                ' layer, 1 output, 2 feather switch, 3 feather distance) is what Validate and
                ' Execute index by. If any step throws, the catch returns Nothing rather than a
                ' partial list.
                Dim parameterList As IArray = New ESRI.ArcGIS.esriSystem.Array()

                ' Input Polyline Feature Layer
                Dim inParam1 As IGPParameterEdit = New GPParameter()
                ' The domain limits the input layer to polyline geometry.
                Dim fcDomain1 As IGPFeatureClassDomain = New GPFeatureClassDomain()
                fcDomain1.AddType(esriGeometryType.esriGeometryPolyline)
                inParam1.DataType = New GPFeatureLayerType()
                inParam1.Domain = CType(fcDomain1, IGPDomain)
                inParam1.Value = New GPFeatureLayer()
                inParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inParam1.DisplayName = ResourceLoader.GetString(153949)
                inParam1.Name = ResourceLoader.GetString(153976)
                inParam1.Enabled = True
                inParam1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterList.Add(inParam1)

                ' Output
                Dim outParam1 As IGPParameterEdit = New GPParameter()
                ' The output is a data-element feature class whose fields and shape type are
                ' filled in by Validate.
                outParam1.DataType = New DEFeatureClassType()
                outParam1.Value = New DEFeatureClass()
                outParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                outParam1.DisplayName = ResourceLoader.GetString(154003)
                outParam1.Enabled = True
                outParam1.Name = ResourceLoader.GetString(154044)
                outParam1.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameterList.Add(outParam1)


                Dim IGPinMakeFeatherParameter As IGPParameterEdit
                IGPinMakeFeatherParameter = New GPParameter
                IGPinMakeFeatherParameter.DataType = New GPBooleanType
                IGPinMakeFeatherParameter.Value = New GPBoolean
                IGPinMakeFeatherParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                IGPinMakeFeatherParameter.DisplayName = ResourceLoader.GetString(163592)
                IGPinMakeFeatherParameter.Enabled = True
                IGPinMakeFeatherParameter.Name = ResourceLoader.GetString(163619)
                IGPinMakeFeatherParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterList.Add(IGPinMakeFeatherParameter)

                Dim IGPinFeatherParameter As IGPParameterEdit
                IGPinFeatherParameter = New GPParameter
                IGPinFeatherParameter.DataType = New GPDoubleType
                IGPinFeatherParameter.Value = New GPDouble
                IGPinFeatherParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                IGPinFeatherParameter.DisplayName = ResourceLoader.GetString(163646)
                IGPinFeatherParameter.Enabled = True
                IGPinFeatherParameter.Name = ResourceLoader.GetString(163665)
                IGPinFeatherParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterList.Add(IGPinFeatherParameter)

                Return parameterList
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns one message per parameter. Framework checks come first, then tool-specific checks
    ''' replace the message at a parameter's index. Validate also rewrites the output parameter's
    ''' value with a polygon schema derived from the input.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessages
        Try
            NativeMethods.Initialize()
            Dim sDynStr As String
            Dim idx As Integer
            Dim paramDet As IGPParameter
            Dim paramVals As IGPParameter
            Dim thisMessage As IGPMessage

            ' Parameter definitions are built once and cached here. Execute reads the values of the
            ' run from its argument.
            If m_paramvalues Is Nothing Then
                m_paramvalues = ParameterInfo
            End If

            ' InternalValidate compares the values against the definitions and produces the
            ' message list that the loop below edits by index.
            gpMessages = (m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr))

            ' The loop assumes paramvalues has at least as many elements as the definitions, in
            ' the same order.
            For idx = 0 To m_paramvalues.Count - 1

                paramDet = m_paramvalues.Element(idx)
                paramVals = paramvalues.Element(idx)

                m_dvWork = m_gpUtilities.UnpackGPValue(paramVals)
                thisMessage = gpMessages.GetMessage(idx)
                ' Empty values are skipped entirely. An unset output therefore gets no schema, and
                ' an unset distance gets no range check.
                If Not m_dvWork.IsEmpty Then
                    If idx = 0 Then
                        'validate input
                        If m_gpUtilities.Exists(m_dvWork) Then
                            sDynStr = m_dvWork.GetAsText()
                            If sDynStr.Contains(ResourceLoader.GetString(53818)) Then

                                sDynStr = PathNormalizer.Normalize(sDynStr)

                            End If
                        End If

                    ElseIf idx = 1 Then 'output
                        Dim sDynFolder As String
                        sDynStr = m_dvWork.GetAsText()
                        If sDynStr.Contains(ResourceLoader.GetString(53818)) Then
                            sDynStr = PathNormalizer.Normalize(sDynStr)

                        End If

                        ' The workspace type string returned for the output path picks the field
                        ' conversion. One value uses ConvertFieldsWithMap. Two others go through
                        ' CheckOutput and then ConvertFields. Any other non-empty value is
                        ' rejected, and an empty string skips the schema work.
                        sDynFolder = FieldHelper.GetWorkspaceType(sDynStr)
                        If Not sDynFolder = String.Empty Then
                            Dim pValueParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim pValueParam2 As IGPValue = m_gpUtilities.UnpackGPValue(pValueParam)
                            ' If the input cannot be decoded as a table, the messages gathered so
                            ' far are returned at once, so later parameters are not checked in
                            ' this pass.
                            Dim pOutFCell2 As IDETable = m_gpUtilities.DecodeDETable(pValueParam2)
                            If pOutFCell2 Is Nothing Then
                                Return gpMessages
                            End If
                            Dim pOutFC As IDEFeatureClass = CType(pOutFCell2, IDEFeatureClass)

                            Dim pInFields As IFields
                            Dim pOutInFields As IFields
                            Dim pFieldEdit As IFieldEdit
                            Dim pFieldsEdit As IFieldsEdit
                            pInFields = pOutFCell2.Fields
                            ' Fields are edited on a clone, so adding the extra field below leaves
                            ' the input's own field collection untouched.
                            Dim pClone As IClone = CType(pInFields, IClone)
                            pFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            pOutInFields = Nothing
                            If sDynFolder = ResourceLoader.GetString(62093) Then
                                pOutInFields = FieldHelper.ConvertFieldsWithMap(CType(pFieldsEdit, IFields), Nothing)
                            ElseIf sDynFolder = ResourceLoader.GetString(66182) Or _
                                sDynFolder = ResourceLoader.GetString(62112) Then

                                Dim bValidInput As Boolean = True
                                ' An error is raised only when CheckOutput returns True and sets
                                ' bValidInput to False. Validation then stops before the fields
                                ' are converted.
                                If FieldHelper.CheckOutput(sDynStr, bValidInput) Then
                                    If Not bValidInput Then
                                        gpMessages.ReplaceError(idx, 2, paramDet.DisplayName & ResourceLoader.GetString(155214))
                                        Return gpMessages
                                    End If
                                End If
                                pOutInFields = FieldHelper.ConvertFields(CType(pFieldsEdit, IFields))
                            Else
                                gpMessages.ReplaceError(idx, 2, paramDet.DisplayName & ResourceLoader.GetString(155366))
                                Return gpMessages
                            End If

                            ' When the conversion yields Nothing, the cloned input fields are used
                            ' unchanged.
                            If Not pOutInFields Is Nothing Then
                                pFieldsEdit = CType(pOutInFields, IFieldsEdit)
                            End If

                            ' FindField returns -1 when no field has that name. Only then is an
                            ' integer field with the resource name added. A field that already has
                            ' the name is kept as it is, whatever its type.
                            Dim pColm As Long = pFieldsEdit.FindField(ResourceLoader.GetString(64580))
                            If pColm = -1 Then

                                pFieldEdit = New Field
                                pFieldEdit.Name_2 = ResourceLoader.GetString(64580)
                                pFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pFieldEdit)
                            End If


                            ' The schema is set on a clone of the output value: polygon shape type
                            ' plus the prepared fields. Packing it back into paramVals is what
                            ' gives the dialog the polygon output schema rather than the polyline
                            ' input's.
                            Dim ifrom As IClone = CType(m_dvWork, IClone)
                            Dim pset As IGPValue = CType(ifrom.Clone, IGPValue)

                            ' Now make sure there is a shapefield
                            Dim pOutFClass As IDEFeatureClass = CType(pset, IDEFeatureClass)
                            pOutFClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            pOutFCell2 = CType(pOutFClass, IDETable)
                            pOutFCell2.Fields = CType(pFieldsEdit, IFields)

                            pset = CType(pOutFCell2, IGPValue)

                            m_gpUtilities.PackGPValue(pset, paramVals)

                        End If

                    ElseIf idx = 2 Then 'MakeFeather
                    ElseIf idx = 3 Then 'Feather
                        ' Zero passes and any negative value is an error; for example, -1 fails
                        ' and 0 does not. Text that CDbl cannot convert throws, which lands in the
                        ' catch below as a single general error.
                        If CDbl(m_dvWork.GetAsText()) < 0 Then
                            gpMessages.ReplaceError(idx, 2, paramDet.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    End If
                End If
            Next
            Return gpMessages

        Catch ex As Exception
            ' An exception ends the per-parameter checks and adds one general error carrying
            ' Err.Description to the messages collected so far.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the four parameters by position, resolving model variables to their values. It stops
    ''' before any output is touched if the output exists without overwrite, or if either check
    ''' fails. Only then does it delete, build, and report.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, _
                                    ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim bScriptbarOpen As Boolean = False

        Try

            Dim pFromFCell As IFeatureClass = Nothing
            Dim pRadiusParam As IGPParameter
            Dim pRaidusValue As IGPValue
            Dim pRadiusDouble As Double
            Dim pMakeFeatherValue As IGPValue
            Dim pMakeFeatherBoolean As IGPBoolean
            Dim makeFeather As Boolean


            Dim addSB As Boolean

            'Get the inputFeatureLayer
            Dim inParam As IGPParameter = paramvalues.Element(0)

            ' A parameter value may be a variable. It is unpacked to the underlying value before
            ' it is decoded or read as text.
            m_dvWork = inParam.Value
            If TypeOf m_dvWork Is IGPVariable Then
                m_dvWork = m_gpUtilities.UnpackGPValue(m_dvWork)
            End If

            ' DecodeFeatureLayer fills pFromFCell through its by-reference argument. Nothing is
            ' passed for the third argument.
            m_gpUtilities.DecodeFeatureLayer(m_dvWork, pFromFCell, Nothing)

            'Get the output featureclass.
            Dim pToFcName As String
            Dim outParam As IGPParameter
            Dim outValue As IGPValue
            Dim gpSettings As IGeoProcessorSettings

            outParam = paramvalues.Element(1)
            outValue = outParam.Value
            If TypeOf outValue Is IGPVariable Then
                outValue = m_gpUtilities.UnpackGPValue(outValue)
            End If
            ' The output's text becomes the name handed to the builder and the prefix of the
            ' existence messages.
            pToFcName = outValue.GetAsText
            gpSettings = CType(envMgr, IGeoProcessorSettings)

            ' An existing output is deleted only when the overwrite setting is on, once the
            ' checks below have passed. Otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            If m_gpUtilities.Exists(outValue) Then
                If gpSettings.OverwriteOutput Then
                    pOutVal = outValue
                Else
                    message.AddError(2, pToFcName + ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'Get the feather
            pRadiusParam = CType(paramvalues.Element(2), IGPParameter)
            pMakeFeatherValue = pRadiusParam.Value

            If TypeOf pMakeFeatherValue Is IGPVariable Then
                pMakeFeatherValue = CType(m_gpUtilities.UnpackGPValue(pMakeFeatherValue), IGPValue)
            End If

            pMakeFeatherBoolean = CType(pMakeFeatherValue, IGPBoolean)
            makeFeather = pMakeFeatherBoolean.Value
            pRadiusParam = CType(paramvalues.Element(3), IGPParameter)
            pRaidusValue = pRadiusParam.Value

            If TypeOf pRaidusValue Is IGPVariable Then
                pRaidusValue = CType(m_gpUtilities.UnpackGPValue(pRaidusValue), IGPValue)
            End If

            ' The distance is only read when feathering is on; otherwise pRadiusDouble keeps its
            ' default of 0. Text "2.5" gives 2.5. Non-numeric text such as "" adds a warning and
            ' the run continues with 0.
            If makeFeather = True Then
                If Not IsNumeric(pRaidusValue.GetAsText) Then
                    message.AddWarning(ResourceLoader.GetString(163684))
                    pRadiusDouble = 0
                Else
                    pRadiusDouble = CDbl(pRaidusValue.GetAsText)
                End If
            End If

            ' Both checks below show a message and leave without adding a geoprocessing error.
            ' They run before the delete, so a stopped run leaves an existing output in place.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If Not KeyTable.CheckKey(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only here, after every check has passed, and a warning records that
            ' the output was replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pToFcName + ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim str1, idText, sFailText As String
            sFailText = ResourceLoader.GetString(155425)
            str1 = DisplayName
            idText = ResourceLoader.GetString(155480)
            addSB = True
            ' The entry is opened before the work starts. bScriptbarOpen is set only after this
            ' call, so the catch closes an entry only when one was opened.
            DialogHelper.AddToScriptbar(idText, str1, addSB)
            bScriptbarOpen = True

            ' When feathering is off, pRadiusDouble is passed as 0 together with makeFeather
            ' False.
            Dim pNewFcell As IFeatureClass = FeatureClassBuilder2.PolylineToPolygon(pFromFCell, pToFcName, True, makeFeather, pRadiusDouble)

            ' A Nothing result adds an error, then writes a failure entry and a closing entry
            ' whose addSB is False, mirroring the success path below.
            If pNewFcell Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) + str1 + sFailText)
                idText = ResourceLoader.GetString(54021)
                addSB = True
                DialogHelper.AddToScriptbar(idText, str1, addSB)
                idText = ResourceLoader.GetString(54036)
                addSB = False
                DialogHelper.AddToScriptbar(idText, "", addSB)
                Exit Sub
            End If


            ' Success writes a completion entry followed by the same closing entry as the failure
            ' path.
            idText = ResourceLoader.GetString(54127)
            addSB = True
            DialogHelper.AddToScriptbar(idText, str1, addSB)
            idText = ResourceLoader.GetString(54036)
            addSB = False
            DialogHelper.AddToScriptbar(idText, "", addSB)

        Catch ex As Exception
            ' Any exception becomes one error with Err.Description. The scriptbar gets a closing
            ' entry only if an entry was opened earlier.
            message.AddError(2, ResourceLoader.GetString(163824) + Err.Description)
            If bScriptbarOpen Then DialogHelper.AddToScriptbar(ResourceLoader.GetString(54036), "", False)

        End Try
    End Sub
End Class
End Namespace
