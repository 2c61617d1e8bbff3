' Gives the geoprocessing framework a tool that takes a point layer, a second layer of snap
' features, an output path, a distance and three copy flags, and passes them to
' PolygonSnapper.GPSnapPointsFunction, which builds the output feature class. The framework reads
' ParameterInfo to get seven parameters in a fixed order. It calls Validate while they are edited,
' to compare the inputs' spatial references and to derive the output schema. It then calls
' Execute, which reads the same positions, clears an existing output when overwriting is allowed,
' and runs the snapping between paired usage records. The field m_SnapDistance is shared scratch
' that holds whichever parameter value is being unpacked at the moment.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANSnapPoints
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Reused for every parameter in both Validate and Execute, not only the distance, so after any
    ''' step it holds whatever parameter was handled last; nothing should rely on its content
    ''' between calls.
    ''' </summary>
    Private m_SnapDistance As IGPValue
    ''' <summary>
    ''' Parameter definitions, built lazily on the first Validate call and reused afterwards;
    ''' Execute declares a local of the same name that shadows it.
    ''' </summary>
    Private m_paramvarray As IArray
    ''' <summary>
    ''' Single utilities instance used for unpacking, existence checks, decoding layers and tables,
    ''' packing the output schema and deleting an old output.
    ''' </summary>
    Private m_gpUtilities2 As GPUtilities = New GPUtilitiesClass()

    ''' <summary>
    ''' The setter discards its value, so this property always reflects the NativeMethods result at
    ''' the time it is read.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundProcessingEnabled()
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return "Snap Points"
        End Get
    End Property

    ReadOnly Property FullName As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(58), IName)
        End Get
    End Property

    ReadOnly Property HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1117
        End Get
    End Property

    ReadOnly Property HelpFile As String Implements IGPFunction.HelpFile
        Get
            ' The resource text is appended to the application directory with no separator added,
            ' so it must carry its own.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    ReadOnly Property MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(180244)
        End Get
    End Property

    ReadOnly Property Name As String Implements IGPFunction.Name
        Get
            Return "LORBEVANSnapPoints"
        End Get
    End Property

    ReadOnly Property DialogCLSID As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Function GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' A new array is built on every read, and its order fixes the indices 0 to 6 that Validate and
    ''' Execute read by position; reordering or inserting a parameter here must be mirrored in both
    ''' methods. Any exception while building yields Nothing instead of a partial list.
    ''' </summary>
    ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass()
                Dim domain As IGPFeatureClassDomain
                Dim parameter As IGPParameterEdit = New GPParameterClass()
                ' Only the first input gets a geometry domain, limiting it to point layers; the
                ' snap features parameter below has none, so any geometry type is accepted there.
                domain = New GPFeatureClassDomainClass()
                domain.AddType(esriGeometryType.esriGeometryPoint)
                parameter.DataType = New GPFeatureLayerTypeClass()
                parameter.Domain = domain
                parameter.Value = New GPFeatureLayerClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153949)
                parameter.Name = "in_features"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)
                ' Input Snap Features
                parameter = New GPParameterClass()
                parameter.DataType = New GPFeatureLayerTypeClass()
                parameter.Value = New GPFeatureLayerClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(177355)
                parameter.Name = "snap_features"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)
                ' Output Features
                parameter = New GPParameterClass()
                ' The output is a data element rather than a layer, so Validate can clone it and
                ' attach a derived field list before the tool runs.
                parameter.DataType = New DEFeatureClassTypeClass()
                parameter.Value = New DEFeatureClassClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = ResourceLoader.GetString(154003)
                parameter.Name = "out_features"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)
                ' Snap Distance
                parameter = New GPParameterClass()
                ' A plain double with no domain, so no range or unit is enforced here; Execute
                ' converts its text form to a Double.
                parameter.DataType = New GPDoubleTypeClass()
                parameter.Value = New GPDoubleClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(180283)
                parameter.Enabled = True
                parameter.Name = "snap_distance"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)
                ' Copy Points
                parameter = New GPParameterClass()
                ' The three copy flags are optional, and each starts from a fresh GPBooleanClass
                ' value, so Execute can read IGPBoolean.Value from them even if the user never
                ' sets one.
                parameter.DataType = New GPBooleanTypeClass()
                parameter.Value = New GPBooleanClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(180341)
                parameter.Enabled = True
                parameter.Name = "copy_point"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(parameter)
                ' Copy Line Vertices
                parameter = New GPParameterClass()
                parameter.DataType = New GPBooleanTypeClass()
                parameter.Value = New GPBooleanClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(180401)
                parameter.Enabled = True
                parameter.Name = "copy_line_vertices"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(parameter)
                ' Copy Polygon Vertices
                parameter = New GPParameterClass()
                parameter.DataType = New GPBooleanTypeClass()
                parameter.Value = New GPBooleanClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(180457)
                parameter.Enabled = True
                parameter.Name = "copy_polygon_vertices"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(parameter)
                Return parameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks first, then adds tool-specific ones by parameter index: index 1 is
    ''' compared with index 0 for spatial reference, and index 2 gets a derived schema copied from
    ''' index 0 plus two coordinate fields. The two feature class locals start as Nothing on every
    ''' call, so the comparison only sees datasets decoded within the same pass.
    ''' </summary>
    Function Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim m_InputDataset1 As IFeatureClass = Nothing
        Dim m_InputDataset2 As IFeatureClass = Nothing
        ' Initialize the output Geoprocessor messages
        Dim returnMessages As IGPMessages = New GPMessagesClass()
        Try
            NativeMethods.CheckLicense()
            If m_paramvarray Is Nothing Then
                m_paramvarray = Me.ParameterInfo
            End If
            ' InternalValidate returns one message per parameter, which is why GetMessage(i) and
            ' ReplaceError(i, ...) below address the same slot as the parameter being examined.
            returnMessages = Me.m_gpUtilities2.InternalValidate(m_paramvarray, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_paramvarray.Count - 1
                Dim param As IGPParameter = m_paramvarray.Element(i)
                Dim gpvar As IGPParameter = paramvalues.Element(i)
                m_SnapDistance = m_gpUtilities2.UnpackGPValue(gpvar)
                Dim message As IGPMessage = returnMessages.GetMessage(i)
                ' Empty values are skipped, so no schema is derived until an output path has been
                ' entered.
                If Not m_SnapDistance.IsEmpty Then
                    If i = 0 Then
                        If Me.m_gpUtilities2.Exists(m_SnapDistance) Then
                            Dim dataElementName As String = m_SnapDistance.GetAsText()
                            If dataElementName.Contains(ResourceLoader.GetString(53818)) Then
                                dataElementName = PathNormalizer.GetFilePathFromSDEConnectionFile(dataElementName)
                            End If
                            ' Index 0 is visited before index 1 in this loop, so m_InputDataset1
                            ' is already filled when the spatial references are compared.
                            Me.m_gpUtilities2.DecodeFeatureLayer(Me.m_SnapDistance, m_InputDataset1, Nothing)
                        End If
                    ElseIf i = 1 Then
                        If Me.m_gpUtilities2.Exists(m_SnapDistance) Then
                            Dim pDatasetName2 As String = Me.m_SnapDistance.GetAsText()
                            If pDatasetName2.Contains(ResourceLoader.GetString(53818)) Then
                                pDatasetName2 = PathNormalizer.GetFilePathFromSDEConnectionFile(pDatasetName2)
                            End If
                            Me.m_gpUtilities2.DecodeFeatureLayer(Me.m_SnapDistance, m_InputDataset2, Nothing)
                            ' If the first input did not decode, no comparison is made and no
                            ' spatial reference error appears, even when both inputs are set.
                            If Not m_InputDataset1 Is Nothing Then
                                Dim dataset1 As IGeoDataset = CType(m_InputDataset1, IGeoDataset)
                                Dim spRef1 As ISpatialReference = dataset1.SpatialReference
                                Dim dataset2 As IGeoDataset = CType(m_InputDataset2, IGeoDataset)
                                Dim spRef2 As ISpatialReference = dataset2.SpatialReference
                                If Not NativeMethods.CompareSpatialReferences(spRef1, spRef2) Then
                                    returnMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                End If
                            End If
                        End If
                    ElseIf i = 2 Then
                        Dim pDatasetName As String = Me.m_SnapDistance.GetAsText()
                        If pDatasetName.Contains(ResourceLoader.GetString(53818)) Then
                            pDatasetName = PathNormalizer.GetFilePathFromSDEConnectionFile(pDatasetName)
                        End If

                        ' The workspace kind is judged from the output path; an empty result means
                        ' it is not recognized, and the whole schema step is skipped, leaving the
                        ' output value untouched.
                        Dim strDsType As String = FieldHelper.GetDatasetType(pDatasetName)
                        If strDsType <> String.Empty Then

                            Dim inFeatures As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim gpObject1 As IGPValue = Me.m_gpUtilities2.UnpackGPValue(inFeatures)
                            Dim pInputDEFeatureClass As IDETable = Me.m_gpUtilities2.DecodeDETable(gpObject1)
                            ' When the first input cannot be read as a table, the messages
                            ' gathered so far are returned at once and later parameters are not
                            ' examined.
                            If pInputDEFeatureClass Is Nothing Then
                                Return returnMessages
                            End If
                            Dim pInDeFeatClass As IDEFeatureClass = pInputDEFeatureClass
                            Dim pInFields As IFieldsEdit = pInputDEFeatureClass.Fields
                            Dim pClone As IClone = pInFields
                            ' The field list is cloned so that adding fields does not change the
                            ' input layer's own schema.
                            Dim pInCloneFields As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            Dim pFieldsTemp As IFields = Nothing
                            If strDsType = "Shapefiles" Then
                                'Output as shapefile 
                                pFieldsTemp = FieldHelper.CreateShapeFileFields(CType(pInCloneFields, IFields), Nothing)
                            ElseIf strDsType = "Personal Geodatabase" Or strDsType = "File Geodatabase" Then
                                'Output as allowed by GDO 
                                Dim blnRetValiue As Boolean = True
                                ' A true return means the name could be checked; the flag then
                                ' tells whether it is acceptable, and an unacceptable name records
                                ' an error and leaves the Try, ending the loop for all remaining
                                ' parameters.
                                If FieldHelper.ValidateName(pDatasetName, blnRetValiue) Then
                                    If Not blnRetValiue Then
                                        returnMessages.ReplaceError(i, 2, CStr(param.DisplayName & ResourceLoader.GetString(155214)))
                                        Exit Try
                                    End If
                                End If
                                pFieldsTemp = FieldHelper.CreatePersonalFileFields(CType(pInCloneFields, IFields))
                            Else
                                ' For any other workspace kind an error is recorded, pFieldsTemp
                                ' stays Nothing, and the schema below is still built from the
                                ' unconverted cloned fields.
                                returnMessages.ReplaceError(2, 2, CStr(param.DisplayName & ResourceLoader.GetString(155366)))
                            End If
                            If Not pFieldsTemp Is Nothing Then
                                pInCloneFields = CType(pFieldsTemp, IFieldsEdit)
                            End If
                            ' FindField returns -1 when a field is absent, so each coordinate
                            ' field is added only once; an input that already carries ORIG_NEAR_X
                            ' from an earlier run keeps its single copy.
                            Dim OIndex As Long = pInCloneFields.FindField("ORIG_NEAR_X")
                            If OIndex = -1 Then
                                Dim pField As IFieldEdit = New FieldClass()
                                pField.Name_2 = "ORIG_NEAR_X"
                                pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pInCloneFields.AddField(pField)

                            End If
                            OIndex = pInCloneFields.FindField("ORIG_NEAR_Y")
                            If OIndex = -1 Then
                                Dim pField As IFieldEdit = New FieldClass()
                                pField.Name_2 = "ORIG_NEAR_Y"
                                pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pInCloneFields.AddField(pField)

                            End If

                            ' At this point m_SnapDistance holds the output parameter's value;
                            ' cloning it means the packed value is a new object, and copying the
                            ' input's shape type gives the derived output the input's point
                            ' geometry.
                            Dim pFClone As IClone = m_SnapDistance
                            Dim pOutputDEFeatureClass As IDEFeatureClass = pFClone.Clone
                            pOutputDEFeatureClass.ShapeType = pInDeFeatClass.ShapeType
                            Dim pOutputDETable As IDETable = pOutputDEFeatureClass
                            pOutputDETable.Fields = pInCloneFields
                            Dim gpObject As IGPValue = pOutputDETable
                            ' Assign output value into output designated by the parameter
                            Me.m_gpUtilities2.PackGPValue(gpObject, gpvar)

                        End If


                    End If
                End If
            Next
        Catch
            ' Any exception in the loop appends one general error carrying the runtime error text
            ' instead of replacing a per-parameter message.
            returnMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
        End Try
        Return returnMessages
    End Function

    ''' <summary>
    ''' Reads the seven parameters by position in the order ParameterInfo defines, unpacking model
    ''' variables first, then runs the checks, removes an old output if needed and calls the
    ''' snapping routine. Each exit path through the Try either records an error or shows a message,
    ''' and usage records are posted only once the opening record has been sent.
    ''' </summary>
    Sub Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager, message As IGPMessages) Implements IGPFunction.Execute
        Dim m_InputDataset1 As IFeatureClass = Nothing
        Dim m_InputDataset2 As IFeatureClass = Nothing
        Dim outputDataName As String
        Dim bUsagePosted As Boolean = False

        Try
            Dim m_paramvarray As IArray = paramvalues
            'Open input dataset
            Dim pGPParameter As IGPParameter = m_paramvarray.Element(0)
            m_SnapDistance = pGPParameter.Value
            ' A value that is a model variable must be unpacked before decoding; every parameter
            ' read below follows the same pattern.
            If TypeOf (m_SnapDistance) Is IGPVariable Then
                m_SnapDistance = Me.m_gpUtilities2.UnpackGPValue(m_SnapDistance)
            End If
            Me.m_gpUtilities2.DecodeFeatureLayer(m_SnapDistance, m_InputDataset1, Nothing)

            pGPParameter = m_paramvarray.Element(1)
            m_SnapDistance = pGPParameter.Value
            If TypeOf (m_SnapDistance) Is IGPVariable Then
                m_SnapDistance = Me.m_gpUtilities2.UnpackGPValue(m_SnapDistance)
            End If
            Me.m_gpUtilities2.DecodeFeatureLayer(m_SnapDistance, m_InputDataset2, Nothing)

            pGPParameter = m_paramvarray.Element(2)
            m_SnapDistance = pGPParameter.Value
            'check whether it is model variable or not. If yes, you have to unpack first
            If TypeOf (m_SnapDistance) Is IGPVariable Then
                m_SnapDistance = Me.m_gpUtilities2.UnpackGPValue(m_SnapDistance)
            End If
            ' The output text serves both for user messages and as the path handed to the snapping
            ' routine.
            outputDataName = m_SnapDistance.GetAsText()
            Dim pEnvironmentSettings As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when the overwrite setting is on, once the checks
            ' below have passed. Otherwise an error is added to the messages and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here, not deleted, so nothing is removed if a
            ' later check stops the run.
            If Me.m_gpUtilities2.Exists(m_SnapDistance) Then
                Dim overWriteOutput As Boolean = pEnvironmentSettings.OverwriteOutput
                If overWriteOutput Then
                    pOutVal = m_SnapDistance
                Else
                    message.AddError(2, CStr(outputDataName & ResourceLoader.GetString(153605)))
                    Exit Try
                End If
            End If
            pGPParameter = m_paramvarray.Element(3)
            m_SnapDistance = pGPParameter.Value
            If TypeOf (m_SnapDistance) Is IGPVariable Then
                m_SnapDistance = Me.m_gpUtilities2.UnpackGPValue(m_SnapDistance)
            End If
            ' The text form is converted with CType, so an empty or non-numeric value throws and
            ' is reported through the Catch block below.
            Dim SnapDistance As Double = CType(m_SnapDistance.GetAsText, Double)
            pGPParameter = m_paramvarray.Element(4)
            m_SnapDistance = pGPParameter.Value
            If TypeOf (m_SnapDistance) Is IGPVariable Then
                m_SnapDistance = Me.m_gpUtilities2.UnpackGPValue(m_SnapDistance)
            End If
            Dim CopyPoint As Boolean = CType(m_SnapDistance, IGPBoolean).Value
            pGPParameter = m_paramvarray.Element(5)
            m_SnapDistance = pGPParameter.Value
            If TypeOf (m_SnapDistance) Is IGPVariable Then
                m_SnapDistance = Me.m_gpUtilities2.UnpackGPValue(m_SnapDistance)
            End If
            Dim CopyVertex As Boolean = CType(m_SnapDistance, IGPBoolean).Value
            pGPParameter = m_paramvarray.Element(6)
            m_SnapDistance = pGPParameter.Value
            If TypeOf (m_SnapDistance) Is IGPVariable Then
                m_SnapDistance = Me.m_gpUtilities2.UnpackGPValue(m_SnapDistance)
            End If
            Dim CopyPolygon As Boolean = CType(m_SnapDistance, IGPBoolean).Value
            ' The polygon flag is cleared whenever NativeMethods reports that the snap features
            ' lack polygon geometry, regardless of what the user chose.
            If Not NativeMethods.HasPolygonGeometry(m_InputDataset2) Then
                CopyPolygon = False
            End If

            ' When this check fails, a message is shown through NativeMethods instead of being
            ' added to the tool messages, and the run ends without touching any existing output.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowErrorMessage(ResourceLoader.GetString(148))
                Exit Try
            End If
            If Not KeyTable.ValidateKey(KeyTable.GetKey()) Then
                NativeMethods.ShowErrorMessage(ResourceLoader.GetString(148))
                Exit Try
            End If

            ' The old output is deleted only after all checks have passed, and a warning naming it
            ' is added first.
            If pOutVal IsNot Nothing Then
                message.AddWarning(CStr(outputDataName & ResourceLoader.GetString(153542)))
                Me.m_gpUtilities2.Delete(pOutVal)
            End If

            Dim failMessage As String = ResourceLoader.GetString(155425)
            Dim OPNAME As String = Me.DisplayName
            Dim SPNAME As String = ResourceLoader.GetString(155480)
            Dim [optional] As Boolean = True
            ' Marking the opening usage record as sent tells the Catch block that it must post the
            ' closing record if an exception follows.
            Dim blnSendUsage As Boolean = DialogHelper.PostOperationUsages(SPNAME, OPNAME, [optional])
            bUsagePosted = True
            Dim strEmpty As String

            'Snap Points
            Dim pOutputDataset As IFeatureClass = PolygonSnapper.GPSnapPointsFunction(m_InputDataset1, m_InputDataset2, outputDataName, SnapDistance, CopyPoint, CopyVertex, CopyPolygon)
            ' A Nothing result is treated as failure: an error is added, then a failure record and
            ' the closing record are posted, in that order.
            If pOutputDataset Is Nothing Then
                'report the error
                message.AddError(2, ResourceLoader.GetString(153836) & OPNAME & failMessage)
                SPNAME = ResourceLoader.GetString(54021)
                [optional] = True
                blnSendUsage = DialogHelper.PostOperationUsages(SPNAME, OPNAME, [optional])
                SPNAME = ResourceLoader.GetString(54036)
                strEmpty = ""
                [optional] = False
                blnSendUsage = DialogHelper.PostOperationUsages(SPNAME, strEmpty, [optional])
                Exit Try
            End If
            ' The success path posts its own outcome record followed by the same closing record,
            ' so each run that reaches the snapping call ends with exactly one closing record.
            SPNAME = ResourceLoader.GetString(54127)
            [optional] = True
            blnSendUsage = DialogHelper.PostOperationUsages(SPNAME, OPNAME, [optional])
            SPNAME = ResourceLoader.GetString(54036)
            strEmpty = ""
            [optional] = False
            blnSendUsage = DialogHelper.PostOperationUsages(SPNAME, strEmpty, [optional])

        Catch
            message.AddError(2, ResourceLoader.GetString(180515) & Err.Description)
            ' The closing record is posted here only when the opening one was sent, so a failure
            ' during parameter reading posts no usage records at all.
            If bUsagePosted Then DialogHelper.PostOperationUsages(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
