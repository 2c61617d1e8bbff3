' Implements a geoprocessing tool that turns a point feature layer into a polygon feature class,
' with options for identity, value, date, calculated and sort fields. ParameterInfo defines seven
' parameters, and both Validate and Execute read them by position, so their order is a contract
' between all three. Validate reads the value and date field names, then rebuilds the output's
' field set and Z/M flags so the tool dialog shows the output schema. Execute unpacks every value,
' handles an existing output, runs two licence checks, and passes the strings to
' FeatureClassBuilder2.PointsToPolygons. The conversion is wrapped in DialogHelper.MarkTransaction
' open and close calls.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Runtime.InteropServices
Imports App


Namespace JalneVik
Public Class LORBEVANPointsToPolygons
    Implements IGPFunction, IGPToolBackground

#Region "Implementation of ESRI.ArcGIS.geoprocessing.IGeoProcessorFunction"

    ''' <summary>
    ''' Shared by Validate and Execute for unpacking, decoding, existence checks and deletion of
    ''' geoprocessing values.
    ''' </summary>
    Private gpUtilities As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Holds the parameter definitions Validate passes to InternalValidate. Execute works from its
    ''' own local array and leaves this field alone.
    ''' </summary>
    Private parameters As IArray
    ''' <summary>
    ''' Scratch holder for whichever parameter value is being inspected. Validate and Execute both
    ''' overwrite it, so it carries no state from one call to the next.
    ''' </summary>
    Private tableView As IGPValue

#Region "IGPToolBackground"
    ''' <summary>
    ''' The getter asks NativeMethods on each read. The setter discards what it is given, so callers
    ''' cannot change the answer.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#End Region

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            'return long function name for left panel
            Return (ResourceLoader.GetFromResourceFile(13091))
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            'return GxObject belonging to this toolbox
            Dim pType As Integer
            ' The number selects the entry NameFactory resolves into this toolbox's full name.
            pType = 17
            Return NameFactory.GetFullName(pType)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            'return Help Context ID if the function xml is not present.

            Return 1031
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get

            ' The resource text is joined to the application folder path with no separator added,
            ' so it must supply any separator itself.
            Return My.Application.Info.DirectoryPath + ResourceLoader.GetFromResourceFile(127195)

        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get 'return base file name for metadata file if not defined in the function xml
            Return ResourceLoader.GetFromResourceFile(161511)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get 'return simple function name
            Return ResourceLoader.GetFromResourceFile(2620)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework use its standard parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' Nothing leaves output rendering to the framework's default.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        Return KeyTable.LicenseCheck

    End Function

    ''' <summary>
    ''' Builds a new array of seven parameter definitions on each read. Index 0 is the input point
    ''' layer, 1 is the output feature class, and 2 to 6 are field pickers; Validate and Execute
    ''' rely on these indexes. Any exception during construction makes the property return Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try

                ' Every field picker below shares this UID as its control, so each one opens the
                ' catalog fields dialog.
                Dim pUIDEnv As IUID = New UIDClass
                pUIDEnv.Value = "esriCatalogUI.FieldsGxDialog" 'Of fields

                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParameterEdit As IGPParameterEdit
                '0
                pParameterEdit = New GPParameter
                Dim pFeatureClassDomain As New GPFeatureClassDomain
                ' Only point geometry is accepted, so line or polygon layers fail validation on
                ' parameter 0.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)

                pParameterEdit.DataType = New GPFeatureLayerType
                pParameterEdit.Domain = pFeatureClassDomain
                pParameterEdit.Value = New GPFeatureLayer
                pParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = ResourceLoader.GetFromResourceFile(153949)
                pParameterEdit.Name = "Input_Point_Features"
                pParameterEdit.Enabled = True
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameterEdit)

                '1
                pParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter

                pParameterEdit.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pParameterEdit.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass

                pParameterEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameterEdit.DisplayName = ResourceLoader.GetFromResourceFile(154003)
                pParameterEdit.Enabled = True
                pParameterEdit.Name = "Out_Polygon_Features"
                pParameterEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameterEdit)

                '2
                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New FieldType

                Dim pStringFieldDomain As New GPFieldDomain
                pStringFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pStringFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pStringFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pStringFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pStringFieldDomain.AddType(esriFieldType.esriFieldTypeString)

                pParameterEdit.Domain = pStringFieldDomain
                pParameterEdit.Value = New Field
                pParameterEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = ResourceLoader.GetFromResourceFile(161562)
                pParameterEdit.Enabled = True
                ' The dependency fills the picker's field list from whatever layer is chosen for
                ' parameter 0. The next four pickers use the same pattern.
                pParameterEdit.AddDependency("Input_Point_Features")
                pParameterEdit.Name = "Identity_Field"
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pParameterEdit.ControlCLSID = pUIDEnv
                pParameters.Add(pParameterEdit)

                '3
                pParameterEdit = New GPParameter
                ' The value field picker also accepts the geometry field. Execute then replaces
                ' such a choice with the SHAPE@ token.
                pParameterEdit.DataType = New FieldType

                Dim pStringFieldDomain1 As New GPFieldDomain
                pStringFieldDomain1.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pStringFieldDomain1.AddType(esriFieldType.esriFieldTypeInteger)
                pStringFieldDomain1.AddType(esriFieldType.esriFieldTypeSingle)
                pStringFieldDomain1.AddType(esriFieldType.esriFieldTypeDouble)
                pStringFieldDomain1.AddType(esriFieldType.esriFieldTypeGeometry)

                pParameterEdit.Domain = pStringFieldDomain1
                pParameterEdit.Value = New Field
                pParameterEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = ResourceLoader.GetFromResourceFile(161626)
                pParameterEdit.Enabled = True
                pParameterEdit.AddDependency("Input_Point_Features")
                pParameterEdit.Name = "Add_Value_Fields"
                ' Optional, so an empty value is skipped by Validate's loop and sent to Execute as
                ' empty text.
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                pParameterEdit.ControlCLSID = pUIDEnv
                pParameters.Add(pParameterEdit)

                '4
                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New FieldType

                Dim pStringFieldDomain2 As New GPFieldDomain
                pStringFieldDomain2.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pStringFieldDomain2.AddType(esriFieldType.esriFieldTypeInteger)
                pStringFieldDomain2.AddType(esriFieldType.esriFieldTypeSingle)
                pStringFieldDomain2.AddType(esriFieldType.esriFieldTypeDouble)
                pStringFieldDomain2.AddType(esriFieldType.esriFieldTypeGeometry)

                pParameterEdit.Domain = pStringFieldDomain2
                pParameterEdit.Value = New Field
                pParameterEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = ResourceLoader.GetFromResourceFile(161785)
                pParameterEdit.Enabled = True
                pParameterEdit.AddDependency("Input_Point_Features")
                pParameterEdit.Name = "Add_Date_Fields"
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                pParameterEdit.ControlCLSID = pUIDEnv
                pParameters.Add(pParameterEdit)

                '5
                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New FieldType

                Dim pStringFieldDomain3 As New GPFieldDomain
                pStringFieldDomain3.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pStringFieldDomain3.AddType(esriFieldType.esriFieldTypeInteger)
                pStringFieldDomain3.AddType(esriFieldType.esriFieldTypeSingle)
                pStringFieldDomain3.AddType(esriFieldType.esriFieldTypeDouble)

                ' The calculated field picker accepts numeric types only.
                pParameterEdit.Domain = pStringFieldDomain3
                pParameterEdit.Value = New Field
                pParameterEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = ResourceLoader.GetFromResourceFile(161944)
                pParameterEdit.Enabled = True
                pParameterEdit.AddDependency("Input_Point_Features")
                pParameterEdit.Name = "Calculated_Fields"
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                pParameterEdit.ControlCLSID = pUIDEnv
                pParameters.Add(pParameterEdit)

                '6
                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New FieldType

                Dim pStringFieldDomain4 As New GPFieldDomain
                pStringFieldDomain4.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pStringFieldDomain4.AddType(esriFieldType.esriFieldTypeInteger)
                pStringFieldDomain4.AddType(esriFieldType.esriFieldTypeSingle)
                pStringFieldDomain4.AddType(esriFieldType.esriFieldTypeDouble)
                pStringFieldDomain4.AddType(esriFieldType.esriFieldTypeString)

                pParameterEdit.Domain = pStringFieldDomain4
                pParameterEdit.Value = New Field
                pParameterEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = ResourceLoader.GetFromResourceFile(161990)
                pParameterEdit.Enabled = True
                pParameterEdit.AddDependency("Input_Point_Features")
                pParameterEdit.Name = "Sort_Fields"
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                pParameterEdit.ControlCLSID = pUIDEnv
                pParameters.Add(pParameterEdit)

                Return pParameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's internal validation first, then adjusts only the output parameter. It
    ''' derives a polygon schema from the input's fields and writes it back into paramvalues. An
    ''' early Return hands back the messages built so far. Any exception becomes a single error
    ''' message that wraps the exception text.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pOutGPValue As IGPParameter
        Try
            NativeMethods.LogMessages()
            Dim pOutParam As IGPParameter
            Dim pGPValue As IGPValue
            Dim val, val1, val1c, val3, val4 As String


            ' The definitions are built here on first use and kept.
            If (parameters Is Nothing = True) Then parameters = ParameterInfo

            Dim pOutputGPMessage As IGPMessage
            pGPMessages = gpUtilities.InternalValidate(parameters, paramvalues, updateValues, True, envMgr)

            Dim pOutParam1 As IGPParameter
            ' Read before the loop because the output case needs both field names: index 3 drives
            ' HasZ and index 4 drives HasM.
            pOutParam1 = paramvalues.Element(3)
            Dim pGPValue1 As IGPValue
            pGPValue1 = gpUtilities.UnpackGPValue(pOutParam1)
            val3 = pGPValue1.GetAsText

            Dim pOutParam2 As IGPParameter
            pOutParam2 = paramvalues.Element(4)
            Dim pGPValue2 As IGPValue
            pGPValue2 = gpUtilities.UnpackGPValue(pOutParam2)
            val4 = pGPValue2.GetAsText
            ' Walks all seven definitions in the same order as paramvalues, so an index names the
            ' same parameter in both arrays.
            For index As Integer = 0 To parameters.Count - 1 Step 1
                pOutParam = parameters.Element(index)
                pOutGPValue = paramvalues.Element(index)
                tableView = gpUtilities.UnpackGPValue(pOutGPValue)
                pOutputGPMessage = pGPMessages.GetMessage(index)
                ' Empty values are skipped, so an unset output parameter is left exactly as the
                ' framework validated it.
                If Not tableView.IsEmpty Then
                Else
                    Continue For
                End If
                Select Case index
                    Case 0
                        If gpUtilities.Exists(tableView) Then
                            val = tableView.GetAsText()
                            If (val.Contains(";")) Then
                                ' Multi-value text carries the ';' delimiter, which the helper
                                ' strips before the text is used.
                                val = PathNormalizer.ET_StringStripDelimChr(val)
                            End If
                        End If
                    Case 1

                        val1 = tableView.GetAsText()
                        If (val1.Contains(";")) Then
                            val1 = PathNormalizer.ET_StringStripDelimChr(val1)
                        End If
                        ' Characters that cannot appear in a file name are removed. Text that is
                        ' empty afterwards leaves the output untouched.
                        val1c = FieldHelper.ET_StripFileNameOfIllegals(val1)

                        If Not val1c = String.Empty Then

                            Dim pInParam As IGPParameter
                            pInParam = paramvalues.Element(0)
                            Dim pInGPValue As IGPValue
                            pInGPValue = gpUtilities.UnpackGPValue(pInParam)
                            Dim pDETable As IDETable
                            ' If the input cannot be decoded as a data element table, validation
                            ' stops here. The output keeps whatever value it already had.
                            pDETable = gpUtilities.DecodeDETable(pInGPValue)
                            If (pDETable Is Nothing) Then Return pGPMessages
                            Dim pDEFeatureClass As IDEFeatureClass
                            pDEFeatureClass = pDETable

                            Dim pFields As IFields
                            Dim pFieldsClone As IFieldsEdit

                            pFields = pDETable.Fields
                            Dim pClone As IClone = DirectCast(pFields, IClone)
                            ' The field collection is cloned so the fields added below change only
                            ' the derived output schema, not the input's data element.
                            pFieldsClone = DirectCast(pClone.Clone, IFieldsEdit)

                            Dim idx2, idx3 As Integer
                            ' FindField returns -1 when a name is absent, and an empty selection
                            ' finds nothing. For example, with no date field chosen idx2 is -1, so
                            ' HasM is later set to False.
                            idx2 = pFieldsClone.FindField(val4)
                            idx3 = pFieldsClone.FindField(val3)
                            Dim pNewFieldsClone As IFields = Nothing
                            ' The cleaned text picks which extra fields are appended. Any text
                            ' other than the three literal options gives an error on this
                            ' parameter and ends validation.
                            If val1c = "Defined" Then
                                pNewFieldsClone = FieldHelper.ET_AddDefinedFields(pFieldsClone, Nothing)
                            ElseIf val1c = "AddDate" Or val1c = "Add and Sort Date" Then
                                Dim pStringFieldDomain2 As Boolean = True
                                ' The flag goes in as True. An error is raised only when the call
                                ' returns True and the flag is False afterwards.
                                Dim bret3 As Boolean = FieldHelper.ET_CheckFieldTypeExists(val1, pStringFieldDomain2)

                                If (bret3) Then
                                    If pStringFieldDomain2 = False Then
                                        pGPMessages.ReplaceError(index, 2, pOutParam.DisplayName + " must be a valid date type ")
                                        Return pGPMessages
                                    End If
                                End If

                                pNewFieldsClone = FieldHelper.ET_AddDateFields(pFieldsClone)

                            Else
                                pGPMessages.ReplaceError(index, 2, pOutParam.DisplayName + " contains an invalid option or has no option selected.")
                                Return pGPMessages

                            End If

                            ' A Nothing result from a helper keeps the cloned input fields
                            ' unchanged rather than clearing them.
                            If Not (pNewFieldsClone Is Nothing) Then
                                pFieldsClone = pNewFieldsClone
                            End If
                            Dim lidx As Long
                            ' Adds an integer Key field only when the schema lacks one, so running
                            ' validation again does not add a duplicate.
                            lidx = pFieldsClone.FindField("Key")
                            If lidx = -1 Then
                                Dim pNField As IFieldEdit
                                pNField = New Field
                                pNField.Name = "Key"
                                pNField.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsClone.AddField(CType(pNField, ESRI.ArcGIS.Geodatabase.IField))
                            End If

                            Dim pGPVclone As IClone
                            pGPVclone = CType(tableView, IClone)
                            ' The output value is cloned before being edited, so changes are
                            ' packed back explicitly instead of mutating the value still held by
                            ' the framework.
                            pGPValue = pGPVclone.Clone
                            Dim pOutputDEFeatClass As IDEFeatureClass
                            pOutputDEFeatClass = pGPValue

                            pOutputDEFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon

                            ' Z support follows the value field: if Add_Value_Fields names an
                            ' existing input field, for example at index 4, idx3 is 4 and HasZ
                            ' becomes True.
                            If Not idx3 = -1 Then
                                pOutputDEFeatClass.HasZ = True
                            Else
                                pOutputDEFeatClass.HasZ = False
                            End If

                            If Not idx2 = -1 Then
                                pOutputDEFeatClass.HasM = True
                            Else
                                pOutputDEFeatClass.HasM = False
                            End If

                            pDETable = pOutputDEFeatClass
                            pDETable.Fields = pFieldsClone

                            pGPValue = pDETable
                            ' Writes the edited data element back into the output parameter, which
                            ' is how the dialog learns the derived schema.
                            gpUtilities.PackGPValue(pGPValue, pOutGPValue)
                        End If

                    ' The remaining parameters need no checks beyond the framework's
                    ' InternalValidate.
                    Case 2

                    Case 3

                    Case 4

                    Case 5

                    Case 6

                End Select

            Next

            Return pGPMessages
        Catch ex As Exception
            ' The exception text is placed between two resource strings and reported as a single
            ' error.
            pGPMessages.AddError(2, ResourceLoader.GetFromResourceFile(153516) + ex.Message + ResourceLoader.GetFromResourceFile(153523))
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads all seven values in order and only then runs the licence checks. Deleting an existing
    ''' output and opening the transaction mark wait until both checks pass. A failed check shows a
    ''' message box and returns without adding an error to message. Any exception adds an error and
    ''' closes the mark if it was opened.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        ' Despite its name, this receives the input point feature class from DecodeFeatureLayer.
        Dim pOutputPointFeatures As IFeatureClass = Nothing
        Dim sTemp As String = String.Empty
        Dim bMarkOpen As Boolean = False

        Try
            ' Execute keeps the runtime values in a local array, so the field Validate uses keeps
            ' the definitions. tableView is reused as a holder for each parameter in turn.
            Dim parameters As IArray = paramvalues
            Dim ptPParameter As IGPParameter

            ptPParameter = parameters.Element(0)
            tableView = ptPParameter.Value

            ' Values bound to a model variable arrive wrapped and must be unpacked before they can
            ' be decoded or read as text. Each parameter below repeats this step.
            If TypeOf tableView Is IGPVariable Then
                tableView = gpUtilities.UnpackGPValue(tableView)
            End If
            gpUtilities.DecodeFeatureLayer(tableView, pOutputPointFeatures, Nothing)

            ptPParameter = parameters.Element(1)
            tableView = ptPParameter.Value

            If TypeOf tableView Is IGPVariable Then
                tableView = gpUtilities.UnpackGPValue(tableView)
            End If
            ' The output's text path is captured here because tableView is reused for the next
            ' parameter.
            Dim pOutPolyFCVal As String = tableView.GetAsText
            Dim pGPSettings As IGeoProcessorSettings
            pGPSettings = envMgr
            ' An existing output is deleted only when the environment allows overwriting.
            ' Otherwise the run ends with an error before the licence checks or the conversion.
            ' The deletion waits until the licence checks have passed.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here. If it is Nothing later, there was
            ' nothing to delete.
            If gpUtilities.Exists(tableView) Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = tableView
                Else
                    message.AddError(2, pOutPolyFCVal + " already exists.")
                    Exit Sub
                End If
            End If

            ptPParameter = parameters.Element(2)
            tableView = ptPParameter.Value

            If TypeOf tableView Is IGPVariable Then
                tableView = gpUtilities.UnpackGPValue(tableView)
            End If
            ' The identity field name is passed on as plain text.
            sTemp = tableView.GetAsText


            ptPParameter = parameters.Element(3)
            tableView = ptPParameter.Value

            If TypeOf tableView Is IGPVariable Then
                tableView = gpUtilities.UnpackGPValue(tableView)
            End If
            Dim pValAddpValue As String = tableView.GetAsText

            Dim idx6 As Integer

            ' Names are resolved against the input feature class. A name that is not found,
            ' including an empty one, is passed through unchanged.
            idx6 = pOutputPointFeatures.FindField(pValAddpValue)

            If (Not idx6 = -1) Then
                Dim pField6 As IField
                pField6 = pOutputPointFeatures.Fields.Field(idx6)
                If pField6.Type = esriFieldType.esriFieldTypeGeometry Then
                    ' SHAPE@ stands in for the geometry field, so PointsToPolygons receives a
                    ' token instead of the field's name.
                    pValAddpValue = "SHAPE@"
                End If
            End If

            ptPParameter = parameters.Element(4)
            tableView = ptPParameter.Value

            If TypeOf tableView Is IGPVariable Then
                tableView = gpUtilities.UnpackGPValue(tableView)
            End If
            Dim pValAddpDate As String = tableView.GetAsText

            ' Same lookup as for the value field, applied to the date field selection.
            idx6 = pOutputPointFeatures.FindField(pValAddpDate)

            If (Not idx6 = -1) Then
                Dim pField6 As IField
                pField6 = pOutputPointFeatures.Fields.Field(idx6)
                If pField6.Type = esriFieldType.esriFieldTypeGeometry Then
                    pValAddpDate = "SHAPE@"
                End If
            End If

            ptPParameter = parameters.Element(5)
            tableView = ptPParameter.Value

            If TypeOf tableView Is IGPVariable Then
                tableView = gpUtilities.UnpackGPValue(tableView)
            End If
            ' Calculated and sort field selections are passed as their raw text, including any ';'
            ' separators for multiple fields.
            Dim pCalcFields As String = tableView.GetAsText

            ptPParameter = parameters.Element(6)
            tableView = ptPParameter.Value

            If TypeOf tableView Is IGPVariable Then
                tableView = gpUtilities.UnpackGPValue(tableView)
            End If
            Dim pSortFields As String = tableView.GetAsText

            ' If this sum of table entries is not 10, a resource message box is shown and the run
            ' ends before anything is written.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                Dim bShown As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetFromResourceFile(148))
                Return
            End If

            ' An expired key stops the run the same way: a message box and no entry in message.
            If Not KeyTable.LM_ExpirationCheck(KeyTable.GetLicenseKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetFromResourceFile(148))
                Return
            End If

            ' Deletion runs only after both checks pass, so a refused run never removes an
            ' existing output.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pOutPolyFCVal + " exists. Overwriting existing output and contents.")
                gpUtilities.Delete(pOutVal)
            End If

            Dim sMessage As String = "Point To Polygon Conversion"
            Dim tDisplayName As String = DisplayName
            Dim itemName As String = "Point To Polygon"
            Dim tipOpen As Boolean = True
            ' Opens the transaction mark. bMarkOpen is set without checking the return value, so
            ' the Catch block closes the mark whenever this point was reached.
            Dim bret As Boolean = DialogHelper.MarkTransaction(itemName, tDisplayName, tipOpen)
            bMarkOpen = True

            Dim pOutputPolyFeatures As IFeatureClass

            ' Takes the input feature class, output path, identity field, calculated fields, a
            ' resource string, the value and date field names (possibly SHAPE@), and sort fields.
            ' A Nothing result is treated as failure.
            pOutputPolyFeatures = FeatureClassBuilder2.PointsToPolygons(pOutputPointFeatures, pOutPolyFCVal, sTemp, pCalcFields, ResourceLoader.GetFromResourceFile(9171), pValAddpValue, pValAddpDate, pSortFields)

            If (pOutputPolyFeatures Is Nothing = True) Then
                message.AddError(2, ResourceLoader.GetFromResourceFile(153836) + tDisplayName + sMessage)
                ' On failure an error mark is written, then the mark named Point_to_Polygon is
                ' closed with tipOpen False.
                Dim pMarkName As String = "Point_to_Polygon" + "ERROR"
                tipOpen = True
                bret = DialogHelper.MarkTransaction(pMarkName, tDisplayName, tipOpen)
                pMarkName = "Point_to_Polygon"
                tipOpen = False
                bret = DialogHelper.MarkTransaction(pMarkName, "", tipOpen)
            Else

                ' On success a resource-named mark is written, then the same Point_to_Polygon mark
                ' is closed with an empty item name.
                Dim pMarkName As String = ResourceLoader.GetFromResourceFile(54127)
                Dim tipOpen1 As Boolean = True
                bret = DialogHelper.MarkTransaction(pMarkName, tDisplayName, tipOpen1)

                pMarkName = "Point_to_Polygon"
                itemName = ""
                tipOpen1 = False
                bret = DialogHelper.MarkTransaction(pMarkName, itemName, tipOpen1)

            End If
        Catch ex As Exception
            ' Exceptions from anywhere in the run, including reading parameters, end up here as
            ' one error entry.
            message.AddError(2, "Point To Polygon Conversion Error: " & ex.Message)
            ' Closes the mark only if it was opened, so an exception before MarkTransaction does
            ' not send an unmatched close.
            If bMarkOpen Then DialogHelper.MarkTransaction("Point_to_Polygon", "", False)
        End Try

    End Sub
#End Region
End Class
End Namespace
