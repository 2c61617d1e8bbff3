' Provides a geoprocessing tool that takes a point feature layer, an output feature class and an
' optional non-negative distance, and hands them to App.BufferBuilder to build a polyline feature
' class. ParameterInfo defines the three parameters in a fixed order, and both Validate and
' Execute read them by index 0, 1 and 2. Validate caches those definitions in m_paramvalues on its
' first call. It derives the output schema by cloning the input fields, converting them for the
' chosen output table format, adding four result fields and setting the shape type to polyline.
' Execute unpacks the same parameters, handles an existing output, runs the build and posts status
' through App.DialogHelper. m_inputDataset is shared scratch that both methods overwrite for every
' parameter they read.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
''' <summary>
''' Implements IGPFunction so the geoprocessing framework can describe, validate and run the tool,
''' and IGPToolBackground to report whether it may run in the background.
''' </summary>
Public Class LORBEVANClosestFeatureDistance
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute overwrite it for each
    ''' parameter, so between calls it reflects only the last one read.
    ''' </summary>
    Private m_inputDataset As IGPValue
    ''' <summary>
    ''' Parameter definitions built from ParameterInfo on the first Validate and reused afterwards;
    ''' their indexes line up with the incoming paramvalues array.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' Shared helper used for unpacking, packing, existence checks, table decoding and deleting
    ''' outputs.
    ''' </summary>
    Private g_pUtilities As GPUtilities = New GPUtilitiesClass()

    Public Sub New()

    End Sub

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The answer comes from App.NativeMethods; the setter below discards its value, so the
            ' framework cannot change it.
            Return App.NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute also reads this name as the tool title used in its status and error
            ' messages.
            Return App.ResourceLoader.ETStringArrayList(48969)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get

            Dim intValue As Integer = 126


            ' The name object is built by App.NameFactory from the identifier above.
            Return CType(App.NameFactory.CreateName(intValue), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1018
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Joins the application's directory path with a resource string to form the help file
            ' location.
            Return App.AppServices.ApplicationInstance.Info.DirectoryPath & App.ResourceLoader.ETStringArrayList(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return App.ResourceLoader.ETStringArrayList(158243)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return App.ResourceLoader.ETStringArrayList(6887)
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
        ' Licensing is decided entirely by App.KeyTable.
        Return App.KeyTable.IsAnalysisLicensed()
    End Function

    ''' <summary>
    ''' Builds the parameters in a fixed order: 0 is the required point feature layer, 1 is the
    ''' required output feature class, and 2 is the optional distance. Validate and Execute read
    ''' them by these indexes, so reordering breaks both.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim [paramarray] As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass()
                Dim domain As IGPFeatureClassDomain
                Dim parameter As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                domain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass()
                ' Restricts the input layer to point geometry.
                domain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass()
                parameter.Domain = domain
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass()
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = App.ResourceLoader.ETStringArrayList(153949)
                parameter.Name = App.ResourceLoader.ETStringArrayList(153976)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(parameter)

                'Output
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output starts as an empty DE feature class value so that Validate can later
                ' replace it with a derived schema.
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                'Create an empty feature class value for the output
                parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = App.ResourceLoader.ETStringArrayList(154003)
                parameter.Enabled = True
                parameter.Name = App.ResourceLoader.ETStringArrayList(154044)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramarray].Add(parameter)

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                ' The distance starts empty. Validate skips empty values, so it raises no error,
                ' and Execute treats non-numeric text as 0.
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass()
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = App.ResourceLoader.ETStringArrayList(158306)
                parameter.Enabled = True
                parameter.Name = App.ResourceLoader.ETStringArrayList(158337)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramarray].Add(parameter)

                Return [paramarray]
            Catch
                ' Any failure while building the parameters yields Nothing instead of an
                ' exception.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks first, then walks the parameters by index. It derives the output
    ''' schema at index 1 and checks the distance sign at index 2, replacing the per-parameter
    ''' message where a rule fails.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim messages As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass()
        Try
            App.NativeMethods.Validate()
            ' Lazily caches the definitions so later validations reuse them.
            If m_paramvalues Is Nothing Then m_paramvalues = Me.IGPFunction_ParameterInfo

            ' InternalValidate returns one message per parameter; the loop below addresses them by
            ' the same index i when it replaces errors.
            messages = g_pUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_paramvalues.Count - 1
                Dim parameter As IGPParameter = m_paramvalues.Element(i)

                Dim GpParameter As IGPParameter = paramvalues.Element(i)

                m_inputDataset = g_pUtilities.UnpackGPValue(GpParameter)

                Dim infomsg As IGPMessage = messages.GetMessage(i)

                ' Empty values are skipped, so an unset output or distance raises nothing here.
                If (m_inputDataset.IsEmpty() = False) Then
                    If i = 0 Then
                        If (g_pUtilities.Exists(m_inputDataset)) Then
                            Dim tableName As String = m_inputDataset.GetAsText()

                            If tableName.Contains(App.ResourceLoader.ETStringArrayList(53818)) Then tableName = App.PathNormalizer.ETGetOnlyTable(tableName)
                        End If
                    ElseIf i = 1 Then
                        Dim OutTableText, OutTableName As String

                        OutTableText = m_inputDataset.GetAsText()

                        ' Text containing the resource 53818 string is cut down to its table part
                        ' by ETGetOnlyTable before the format is decided.
                        If OutTableText.Contains(App.ResourceLoader.ETStringArrayList(53818)) Then OutTableText = App.PathNormalizer.ETGetOnlyTable(OutTableText)

                        ' ETGetVfpOrDbf yields a format key; an empty result leaves the output
                        ' parameter as the user entered it, with no derived schema.
                        OutTableName = App.FieldHelper.ETGetVfpOrDbf(OutTableText)

                        If OutTableName <> String.Empty Then
                            Dim v0 As IGPParameter = paramvalues.Element(0)
                            Dim gpValue As IGPValue
                            Dim addfield As IGPValue
                            Dim pInputDETable As IDETable
                            'get the input geometry
                            gpValue = g_pUtilities.UnpackGPValue(v0)
                            pInputDETable = g_pUtilities.DecodeDETable(gpValue)
                            ' If the input cannot be decoded as a table, validation stops here and
                            ' returns the messages gathered so far; the distance at index 2 is
                            ' then not checked.
                            If pInputDETable Is Nothing Then Return messages

                            Dim pInputFeatureClass As IDEFeatureClass = pInputDETable
                            ' Clone Output Fields
                            Dim pOutputFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pInputDETable.Fields
                            ' Cloning the fields means the added result fields never touch the
                            ' input's own field collection.
                            Dim pClone As ESRI.ArcGIS.esriSystem.IClone = pOutputFields

                            Dim pOutputFieldsClone As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pClone.Clone

                            Dim pNewOutputFIelds As IFields = Nothing


                            ' Three format keys are handled. One uses the dBASE field conversion,
                            ' and two use the VFP conversion after ETCheckDbaseVfp. Any other key
                            ' puts an error on the output parameter and ends validation.
                            If OutTableName = App.ResourceLoader.ETStringArrayList(62093) Then
                                pNewOutputFIelds = App.FieldHelper.ETTableToDBASEFields(CType(pOutputFieldsClone, IFields), Nothing)
                            ElseIf OutTableName = App.ResourceLoader.ETStringArrayList(66182) Or OutTableName = App.ResourceLoader.ETStringArrayList(62112) Then
                                Dim isValid As Boolean = True
                                ' The error is raised only when ETCheckDbaseVfp returns True and
                                ' sets isValid to False.
                                If App.FieldHelper.ETCheckDbaseVfp(OutTableText, isValid) Then
                                    If Not isValid Then
                                        messages.ReplaceError(i, 2, parameter.DisplayName & App.ResourceLoader.ETStringArrayList(155214))
                                        Return messages
                                    End If
                                End If
                                pNewOutputFIelds = App.FieldHelper.ETTableToVFPFields(CType(pOutputFieldsClone, IFields))
                            Else
                                messages.ReplaceError(i, 2, parameter.DisplayName & App.ResourceLoader.ETStringArrayList(155366))
                                Return messages
                            End If

                            ' The converted fields replace the clone only when a conversion
                            ' returned something; otherwise the plain clone is used.
                            If Not pNewOutputFIelds Is Nothing Then pOutputFieldsClone = pNewOutputFIelds
                            Dim lField As Long
                            ' Four result fields are added only when a field of that name is
                            ' missing: two Integer and then two Double. Existing fields with those
                            ' names are kept unchanged, so repeated validation does not duplicate
                            ' them.
                            lField = pOutputFieldsClone.FindField(App.ResourceLoader.ETStringArrayList(64602))
                            If lField = -1 Then
                                Dim pField As IField = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                Dim pFieldEdit As IFieldEdit = pField
                                pFieldEdit.Name_2 = App.ResourceLoader.ETStringArrayList(64602)
                                pFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger

                                pOutputFieldsClone.AddField(pField)
                            End If
                            lField = pOutputFieldsClone.FindField(App.ResourceLoader.ETStringArrayList(64624))
                            If lField = -1 Then
                                Dim pField As IField = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                Dim pFieldEdit As IFieldEdit = pField
                                pFieldEdit.Name_2 = App.ResourceLoader.ETStringArrayList(64624)
                                pFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger

                                pOutputFieldsClone.AddField(pField)
                            End If

                            lField = pOutputFieldsClone.FindField(App.ResourceLoader.ETStringArrayList(82458))
                            If lField = -1 Then
                                Dim pField As IField = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                Dim pFieldEdit As IFieldEdit = pField
                                pFieldEdit.Name_2 = App.ResourceLoader.ETStringArrayList(82458)
                                pFieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble

                                pOutputFieldsClone.AddField(pField)
                            End If

                            lField = pOutputFieldsClone.FindField(App.ResourceLoader.ETStringArrayList(91182))
                            If lField = -1 Then
                                Dim pField As IField = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                Dim pFieldEdit As IFieldEdit = pField
                                pFieldEdit.Name_2 = App.ResourceLoader.ETStringArrayList(91182)
                                pFieldEdit.Type_2 = esriFieldType.esriFieldTypeDouble

                                pOutputFieldsClone.AddField(pField)
                            End If

                            ' Create a clone of this parameter which will be the derived output
                            Dim outputFeatureClass As IClone = m_inputDataset
                            ' The derived output is a clone of the value the user entered for the
                            ' output, with its shape type set to polyline and its fields replaced
                            ' by the extended set.
                            addfield = outputFeatureClass.Clone
                            Dim pOutFeatureClass As IDEFeatureClass = addfield
                            'Set the derived output geometry type
                            pOutFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                            Dim pOutTable As IDETable = pOutFeatureClass
                            pOutTable.Fields = pOutputFieldsClone

                            addfield = pOutTable

                            ' Packing writes the derived schema back into the output parameter, so
                            ' its fields and geometry type are visible before the tool runs.
                            g_pUtilities.PackGPValue(addfield, GpParameter)
                        End If
                    ElseIf i = 2 Then
                        'Distance
                        If CDbl(m_inputDataset.GetAsText()) < 0 Then messages.ReplaceError(i, 2, parameter.DisplayName & App.ResourceLoader.ETStringArrayList(153445))
                    End If
                End If
            Next

            Return messages
        Catch
            ' Any exception during validation adds one error that embeds Err.Description between
            ' two resource strings.
            messages.AddError(2, App.ResourceLoader.ETStringArrayList(153516) & Err.Description & App.ResourceLoader.ETStringArrayList(153523))
            Return messages
        End Try
    End Function


    ''' <summary>
    ''' Reads the three parameters in order and refuses an existing output unless overwriting is
    ''' allowed. It runs two checks before deleting anything, then builds the result with
    ''' App.BufferBuilder and reports success or failure through messages and DialogHelper status
    ''' entries.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFeatureClass As IFeatureClass = Nothing
        Dim pOutputName As String

        Dim DisTo As Double

        Dim bProgressOpen As Boolean = False
        Try
            ' Store the paramvalues array
            Dim pParamValues As IArray = paramvalues

            ' Retrieve the first parameter which is in our case the feature layer.
            Dim gpParam As IGPParameter = pParamValues.Element(0)
            ' Get the input value from the parameter.
            m_inputDataset = gpParam.Value

            Dim pQueryFilter As IQueryFilter = Nothing
            ' Values supplied through a variable are unpacked so that the decode sees the
            ' underlying layer.
            If TypeOf m_inputDataset Is IGPVariable Then m_inputDataset = g_pUtilities.UnpackGPValue(m_inputDataset)

            ' Fills pInputFeatureClass and pQueryFilter by reference; the query filter is not used
            ' afterwards.
            g_pUtilities.DecodeFeatureLayer(m_inputDataset, pInputFeatureClass, pQueryFilter)

            gpParam = pParamValues.Element(1)
            m_inputDataset = gpParam.Value
            If TypeOf m_inputDataset Is IGPVariable Then m_inputDataset = g_pUtilities.UnpackGPValue(m_inputDataset)
            pOutputName = m_inputDataset.GetAsText()
            Dim geoProcessorSet As IGeoProcessorSettings = envMgr

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here when OverwriteOutput is on; otherwise the
            ' tool reports an error and returns before doing any work.
            If g_pUtilities.Exists(m_inputDataset) = True Then
                If geoProcessorSet.OverwriteOutput = True Then
                    pOutVal = m_inputDataset
                Else
                    message.AddError(2, pOutputName & App.ResourceLoader.ETStringArrayList(153605))
                    Return
                End If
            End If

            gpParam = pParamValues.Element(2)
            m_inputDataset = gpParam.Value
            If TypeOf m_inputDataset Is IGPVariable Then m_inputDataset = g_pUtilities.UnpackGPValue(m_inputDataset)

            ' A missing or non-numeric distance becomes 0; for example, "250" gives 250.0 and
            ' "abc" gives 0.
            If IsNumeric(m_inputDataset.GetAsText()) Then
                DisTo = CDbl(m_inputDataset.GetAsText())
            Else
                DisTo = 0
            End If

            ' When 2 × Offsets(5) + Offsets(2) + Offsets(9) does not equal 10, a message is shown
            ' and the tool returns before the existing output is deleted.
            If Not (2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10) Then
                Dim msg1 As Boolean = App.NativeMethods.ShowMessage(App.ResourceLoader.ETStringArrayList(148))
                Return
            End If

            ' A failed licence check also returns before the existing output is deleted, so that
            ' output stays in place.
            If App.KeyTable.CheckAnalysisLicence(App.KeyTable.GetLicenceCode()) = False Then
                App.NativeMethods.ShowMessage(App.ResourceLoader.ETStringArrayList(148))
                Return
            End If

            ' The old output is deleted, with a warning, only after both checks above have passed.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pOutputName & App.ResourceLoader.ETStringArrayList(153542))
                g_pUtilities.Delete(pOutVal)
            End If

            Dim sMessageEnd As String = App.ResourceLoader.ETStringArrayList(155425)
            Dim toolTitle As String = Me.IGPFunction_DisplayName
            App.DialogHelper.ETSetAddOns(App.ResourceLoader.ETStringArrayList(155480), toolTitle, True)
            ' Recording that progress was opened lets the Catch decide whether to reset the status
            ' entry.
            bProgressOpen = True

            ' The build receives the input feature class, the output name and the distance;
            ' Nothing signals failure.
            Dim pNewFeatureClass As IFeatureClass = App.BufferBuilder.ETClosestFeatureDistanceToFeatureClass(pInputFeatureClass, pOutputName, DisTo)

            ' On failure the tool adds an error naming the tool, posts the tool title under one
            ' key, and clears the resource 54036 entry. The success path and the Catch also clear
            ' that entry.
            If pNewFeatureClass Is Nothing Then
                message.AddError(2, App.ResourceLoader.ETStringArrayList(153836) & toolTitle & sMessageEnd)
                Dim pOp As String = App.ResourceLoader.ETStringArrayList(54021)
                Dim bExp As Boolean = True
                App.DialogHelper.ETSetAddOns(pOp, toolTitle, bExp)
                Dim key As String = App.ResourceLoader.ETStringArrayList(54036)
                Dim Value As String = ""
                bExp = False
                App.DialogHelper.ETSetAddOns(key, Value, bExp)
                Return
            End If

            Dim skey As String = App.ResourceLoader.ETStringArrayList(54127)
            Dim sValue As String
            Dim bExpand As Boolean = True
            ' On success the tool posts the tool title under the resource 54127 key, then clears
            ' the 54036 entry.
            App.DialogHelper.ETSetAddOns(skey, toolTitle, bExpand)

            skey = App.ResourceLoader.ETStringArrayList(54036)
            sValue = ""
            bExpand = False
            App.DialogHelper.ETSetAddOns(skey, sValue, bExpand)
        Catch
            ' The error includes Err.Description. The 54036 entry is reset only if progress was
            ' opened, so failures before that point leave the dialog untouched.
            message.AddError(2, App.ResourceLoader.ETStringArrayList(158368) & Err.Description)
            If bProgressOpen Then App.DialogHelper.ETSetAddOns(App.ResourceLoader.ETStringArrayList(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
