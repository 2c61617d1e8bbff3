' Defines a geoprocessing tool that takes a point feature layer, a polyline feature layer, an
' output feature class path and a numeric distance, and passes them to
' OutputBuilder.PointAngleAndPosition to create the output. ParameterInfo declares the four
' parameters in a fixed order. Validate and Execute both read paramvalues by the same indexes 0 to
' 3, so reordering one means reordering all three. Validate checks licensing and compares the
' spatial references of the two inputs. When the output path has an extension, it builds the
' output schema from the point layer's fields plus six added fields and packs it into the output
' parameter. Execute decodes the inputs, handles an existing output according to the overwrite
' setting, runs gate checks, calls the builder and writes history notes, reusing m_gpValue as
' scratch for each parameter and m_pInputParam as the cached definitions.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Imports App

Namespace JalneVik
    ''' <summary>
    ''' Capture of GeoProcessing function
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LORBEVANPointAngleAndPosition
        Implements IGPFunction
        Implements IGPToolBackground

#Region "Local variables"
        ''' <summary>
        ''' Scratch holder for the most recently unpacked parameter value; both Validate and Execute
        ''' overwrite it for every parameter, so its content only matters right after each
        ''' assignment.
        ''' </summary>
        Private m_gpValue As IGPValue
        ''' <summary>
        ''' Parameter definitions taken from ParameterInfo on the first Validate call and reused on
        ''' later calls; its element order gives each index its meaning: 0 point layer, 1 polyline
        ''' layer, 2 output, 3 distance.
        ''' </summary>
        Private m_pInputParam As IArray
        ''' <summary>
        ''' Shared helper used to unpack, decode, test existence of, pack back and delete
        ''' geoprocessing values.
        ''' </summary>
        Private m_GPUtils As GPUtilities = New GPUtilitiesClass()

#End Region

#Region "IGPFunction Implementations"

        ''' <summary>
        ''' CanRunInBackground
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                ' The getter's answer comes from NativeMethods, and the setter ignores the
                ' assigned value, so the host cannot change what this returns.
                Return NativeMethods.CheckCanRunInBackground()
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Get DisplayName
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                ' Execute also uses this text as the dataset name in its history notes and in the
                ' failure message.
                Return ResourceLoader.GetString(57332)
            End Get
        End Property

        ''' <summary>
        ''' Get Fullname
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
            Get
                Dim num As Integer = 35
                Return CType(NameFactory.GetFunctionName(num), ESRI.ArcGIS.esriSystem.IName)
            End Get
        End Property

        ''' <summary>
        ''' Get HelpContext
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1094
            End Get
        End Property

        ''' <summary>
        ''' Get HelpFile
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' The resource text is appended directly to the application directory with no
                ' separator inserted, so any path separator must come from one of the two parts.
                Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property

        ''' <summary>
        ''' Get MetadataFile
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(179307)
            End Get
        End Property

        ''' <summary>
        ''' Get Name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                Return ResourceLoader.GetString(3082)
            End Get
        End Property

        ''' <summary>
        ''' Get DialogCLSID
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
            Get
                ' No custom dialog class is supplied for this tool.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' GetRenderer
        ''' </summary>
        ''' <param name="pParam"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        ''' <summary>
        ''' Is licenced
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Licensing is decided entirely by KeyTable.
            Return KeyTable.IsLicensed()
        End Function

        ''' <summary>
        ''' Parameter info
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                ' Builds the four parameter definitions in the order Validate and Execute index
                ' into; any exception while building makes the property return Nothing instead of
                ' a partial array.
                Dim pParameterArray As IArray
                Try
                    pParameterArray = New ESRI.ArcGIS.esriSystem.ArrayClass()
                    Dim pParameter As IGPParameterEdit
                    Dim pGPFeatureClassDomain As IGPFeatureClassDomain

                    ' Index 0: required input feature layer whose domain admits only point
                    ' geometry.
                    pParameter = New GPParameterClass

                    pGPFeatureClassDomain = New GPFeatureClassDomainClass
                    pGPFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)

                    pParameter.DataType = New GPFeatureLayerTypeClass
                    pParameter.Domain = pGPFeatureClassDomain
                    pParameter.Value = New GPFeatureLayerClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = ResourceLoader.GetString(153949)
                    pParameter.Name = ResourceLoader.GetString(153976)
                    pParameter.Enabled = True
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pParameterArray.Add(pParameter)

                    ' Index 1: required input feature layer limited to polylines; Validate
                    ' compares its spatial reference with that of index 0.
                    pParameter = New GPParameterClass

                    pGPFeatureClassDomain = New GPFeatureClassDomainClass
                    pGPFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)

                    pParameter.DataType = New GPFeatureLayerTypeClass
                    pParameter.Domain = pGPFeatureClassDomain
                    pParameter.Value = New GPFeatureLayerClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = ResourceLoader.GetString(177355)
                    pParameter.Name = ResourceLoader.GetString(177390)
                    pParameter.Enabled = True
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pParameterArray.Add(pParameter)

                    ' Index 2: required output feature class; Validate fills in its schema and
                    ' Execute reads its path text.
                    pParameter = New GPParameterClass
                    pParameter.DataType = New DEFeatureClassTypeClass()
                    pParameter.Value = New DEFeatureClass()
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pParameter.DisplayName = ResourceLoader.GetString(154003)
                    pParameter.Enabled = True
                    pParameter.Name = ResourceLoader.GetString(154044)
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pParameterArray.Add(pParameter)

                    ' Index 3: required double; Execute converts its text to Double and passes it
                    ' to the builder as the distance.
                    pParameter = New GPParameterClass
                    pParameter.DataType = New GPDoubleTypeClass()
                    pParameter.Value = New GPDoubleClass()
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = ResourceLoader.GetString(179189)
                    pParameter.Enabled = True
                    pParameter.Name = ResourceLoader.GetString(156183)
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pParameterArray.Add(pParameter)
                    Return pParameterArray

                Catch e As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Validate
        ''' </summary>
        ''' <param name="paramvalues"></param>
        ''' <param name="updateValues"></param>
        ''' <param name="envMgr"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
            ' featureClass is filled while handling index 0 and read while handling index 1, so
            ' the loop must visit the point layer before the polyline layer.
            Dim featureClass As IFeatureClass = Nothing
            Dim message As IGPMessage
            Dim iGpMessages As IGPMessages = New GPMessagesClass

            Dim featureClassNative As IFeatureClass
            featureClassNative = Nothing

            Try
                ' The licence check runs first; if it throws, the Catch below turns the failure
                ' into a single error message.
                NativeMethods.CheckIsLicensedForValidate()
                ' The parameter definitions are built once and kept for later calls.
                If (m_pInputParam Is Nothing) Then
                    m_pInputParam = Me.ParameterInfo
                End If
                ' InternalValidate yields one message per parameter; the loop below replaces
                ' message i with custom errors using the same index.
                iGpMessages = m_GPUtils.InternalValidate(m_pInputParam, paramvalues, updateValues, True, envMgr)

                Dim i As Integer
                Dim pFromParam As IGPParameter
                Dim pToParam As IGPParameter
                ' The loop bound comes from the cached definitions, so paramvalues is assumed to
                ' hold at least as many elements, in the same order.
                For i = 0 To m_pInputParam.Count - 1
                    pFromParam = m_pInputParam.Element(i)
                    pToParam = paramvalues.Element(i)
                    m_gpValue = m_GPUtils.UnpackGPValue(pToParam)
                    message = iGpMessages.GetMessage(i)

                    ' Empty values get no custom checks; if the point layer is empty, featureClass
                    ' stays Nothing and the spatial reference comparison for index 1 is skipped.
                    If Not m_gpValue.IsEmpty Then
                        If (i = 0) Then
                            If (m_GPUtils.Exists(m_gpValue)) Then
                                Dim strName As String = m_gpValue.GetAsText()
                                If strName.Contains(ResourceLoader.GetString(53818)) Then
                                    strName = PathNormalizer.TrimPath(strName)
                                End If
                                ' DecodeFeatureLayer fills featureClass through its ByRef
                                ' argument.
                                m_GPUtils.DecodeFeatureLayer(m_gpValue, featureClass, Nothing)
                            End If
                        ElseIf (i = 1) Then
                            If (m_GPUtils.Exists(m_gpValue)) Then
                                Dim strName1 As String = m_gpValue.GetAsText()
                                If strName1.Contains(ResourceLoader.GetString(53818)) Then
                                    strName1 = PathNormalizer.TrimPath(strName1)
                                End If
                                m_GPUtils.DecodeFeatureLayer(m_gpValue, featureClassNative, Nothing)
                                ' The comparison runs only when index 0 produced a feature class;
                                ' both spatial references are read through IGeoDataset.
                                If Not (featureClass Is Nothing) Then
                                    Dim geoDataset1 As IGeoDataset
                                    geoDataset1 = CType(featureClass, IGeoDataset)
                                    Dim spatialReference As ISpatialReference = geoDataset1.SpatialReference
                                    geoDataset1 = CType(featureClassNative, IGeoDataset)
                                    Dim spatialReferencePF As ISpatialReference = geoDataset1.SpatialReference
                                    If (NativeMethods.IsSameSpatialReference(spatialReference, spatialReferencePF) = False) Then
                                        ' A mismatch turns the polyline parameter's message into
                                        ' an error, which blocks the tool from running.
                                        iGpMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                    End If

                                End If

                            End If

                        ElseIf i = 2 Then
                            ' Index 2 is the output path; it is trimmed when it contains the
                            ' marker text before its extension is taken.
                            Dim inputOutputFC1 As String = m_gpValue.GetAsText()
                            If inputOutputFC1.Contains(ResourceLoader.GetString(53818)) Then
                                inputOutputFC1 = PathNormalizer.TrimPath(inputOutputFC1)
                            End If
                            Dim extension1 As String
                            ' The extension chooses the schema route; an empty extension leaves
                            ' the output parameter's value untouched.
                            extension1 = FieldHelper.GetExtension(inputOutputFC1)


                            If Not extension1 = String.Empty Then
                                Dim pPointFCParam As IGPParameter
                                Dim pPontFCValue As IGPValue
                                Dim pointInputFeatures As IDEFeatureClass
                                Dim deTable As IDETable
                                ' The output schema is derived from the point input at index 0,
                                ' not from the polyline layer.
                                pPointFCParam = paramvalues.Element(0)
                                pPontFCValue = m_GPUtils.UnpackGPValue(pPointFCParam)

                                deTable = m_GPUtils.DecodeDETable(pPontFCValue)
                                ' If the point input cannot be decoded as a table, Exit For ends
                                ' the whole loop, so later indexes keep only the messages
                                ' InternalValidate gave them.
                                If (deTable Is Nothing) Then
                                    Exit For
                                Else

                                    pointInputFeatures = CType(deTable, IDEFeatureClass)
                                    Dim Fields1 As IFieldsEdit = deTable.Fields
                                    Dim cloneObject2 As IClone = Fields1

                                    Dim cloneFields1 As IFieldsEdit
                                    ' The fields are cloned so that converting and adding fields
                                    ' never alters the input layer's own field collection.
                                    cloneFields1 = cloneObject2.Clone()
                                    Dim newFields1 As IFields = Nothing
                                    ' One extension gets DBF-style field conversion and two others
                                    ' get shapefile conversion; any other extension puts an error
                                    ' on the output parameter and stops the loop.
                                    If (extension1 = ResourceLoader.GetString(62093)) Then

                                        newFields1 = FieldHelper.GetFieldsForDbf(CType(cloneFields1, IFields), Nothing)
                                    ElseIf (extension1 = ResourceLoader.GetString(66182) Or extension1 = ResourceLoader.GetString(62112)) Then
                                        Dim bIsContain1 As Boolean = True
                                        ' When HasValidSchemaForShp returns True and sets
                                        ' bIsContain1 to False, the output gets an error and
                                        ' validation stops; a False return skips this check and
                                        ' conversion continues.
                                        If FieldHelper.HasValidSchemaForShp(inputOutputFC1, bIsContain1) Then
                                            If (bIsContain1 = False) Then
                                                iGpMessages.ReplaceError(i, 2, pFromParam.DisplayName + ResourceLoader.GetString(155214))
                                                Exit For
                                            End If
                                        End If
                                        newFields1 = FieldHelper.GetFieldsForShp(CType(cloneFields1, IFields))
                                    Else
                                        iGpMessages.ReplaceError(i, 2, pFromParam.DisplayName + ResourceLoader.GetString(155366))
                                        Exit For
                                    End If

                                    ' If the converter returns Nothing, the unconverted clone is
                                    ' kept as the schema.
                                    If (newFields1 IsNot Nothing) Then
                                        cloneFields1 = newFields1
                                    End If
                                    ' Holds the index FindField returns; -1 means the field is
                                    ' absent.
                                    Dim bIsContain As Long
                                    ' Each of the six fields below is added only when it is
                                    ' missing, so running Validate again on a schema that already
                                    ' has them creates no duplicates; two are integer and four are
                                    ' double.
                                    bIsContain = cloneFields1.FindField(ResourceLoader.GetString(64580))
                                    If (bIsContain = -1) Then
                                        Dim pFieldCurveType As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                        With pFieldCurveType
                                            .Name = ResourceLoader.GetString(64580)
                                            .Type = esriFieldType.esriFieldTypeInteger
                                        End With
                                        cloneFields1.AddField(pFieldCurveType)

                                    End If
                                    bIsContain = cloneFields1.FindField(ResourceLoader.GetString(91182))
                                    If (bIsContain = -1) Then
                                        Dim pFieldBearing As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                        With pFieldBearing
                                            .Name = ResourceLoader.GetString(91182)
                                            .Type = esriFieldType.esriFieldTypeDouble
                                        End With
                                        cloneFields1.AddField(pFieldBearing)

                                    End If
                                    bIsContain = cloneFields1.FindField(ResourceLoader.GetString(105351))
                                    If (bIsContain = -1) Then
                                        Dim pFieldDeflection As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                        With pFieldDeflection
                                            .Name = ResourceLoader.GetString(105351)
                                            .Type = esriFieldType.esriFieldTypeDouble
                                        End With
                                        cloneFields1.AddField(pFieldDeflection)

                                    End If
                                    bIsContain = cloneFields1.FindField(ResourceLoader.GetString(105364))
                                    If (bIsContain = -1) Then
                                        Dim pFieldDistance As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                        With pFieldDistance
                                            .Name = ResourceLoader.GetString(105364)
                                            .Type = esriFieldType.esriFieldTypeDouble
                                        End With
                                        cloneFields1.AddField(pFieldDistance)

                                    End If
                                    bIsContain = cloneFields1.FindField(ResourceLoader.GetString(64635))
                                    If (bIsContain = -1) Then
                                        Dim pFieldDistance As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                        With pFieldDistance
                                            .Name = ResourceLoader.GetString(64635)
                                            .Type = esriFieldType.esriFieldTypeDouble
                                        End With
                                        cloneFields1.AddField(pFieldDistance)

                                    End If

                                    bIsContain = cloneFields1.FindField(ResourceLoader.GetString(179368))
                                    If (bIsContain = -1) Then
                                        Dim pFieldDistance As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                        With pFieldDistance
                                            .Name = ResourceLoader.GetString(179368)
                                            .Type = esriFieldType.esriFieldTypeInteger
                                        End With
                                        cloneFields1.AddField(pFieldDistance)

                                    End If


                                    ' The output value is cloned, and only the clone receives the
                                    ' shape type and fields before being packed back.
                                    Dim pCloneObject As IClone = CType(m_gpValue, ESRI.ArcGIS.esriSystem.IClone)
                                    Dim pOutputPointFeature As IGPValue = pCloneObject.Clone()
                                    Dim pDEFeatureClassOutput As IDEFeatureClass = CType(pOutputPointFeature, IDEFeatureClass)
                                    ' The shape type is copied from the point input, so the output
                                    ' declares the same geometry type as parameter 0.
                                    pDEFeatureClassOutput.ShapeType = pointInputFeatures.ShapeType
                                    deTable = pDEFeatureClassOutput
                                    deTable.Fields = cloneFields1
                                    pOutputPointFeature = deTable
                                    ' PackGPValue writes the schema-bearing value into the output
                                    ' parameter, so the host sees the planned fields before
                                    ' Execute runs.
                                    m_GPUtils.PackGPValue(pOutputPointFeature, pToParam)
                                End If
                            End If
                        End If
                    End If
                Next

                Validate = iGpMessages

            Catch
                ' Any exception inside the block adds one error built from two resource texts
                ' around Err.Description; messages already gathered in iGpMessages are kept.
                iGpMessages.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
                Validate = iGpMessages
            End Try

        End Function

        ''' <summary>
        ''' Execute
        ''' </summary>
        ''' <param name="paramvalues"></param>
        ''' <param name="trackcancel"></param>
        ''' <param name="envMgr"></param>
        ''' <param name="message"></param>
        ''' <remarks></remarks>
        Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
            Dim FeatureClass As IFeatureClass = Nothing
            Dim boundaryLayer As IFeatureClass = Nothing
            Dim pToParam As IGPParameter
            Dim pSpatialReference As ISpatialReference
            pSpatialReference = Nothing
            Dim bProgressOpen As Boolean = False
            Try

                Dim pInputValues As IArray = paramvalues

                ' Execute reads indexes 0 to 3 as ParameterInfo defines them, unpacking each value
                ' first when it arrives as a variable.
                pToParam = pInputValues.Element(0)
                m_gpValue = pToParam.Value
                If TypeOf (m_gpValue) Is IGPVariable Then
                    m_gpValue = m_GPUtils.UnpackGPValue(m_gpValue)
                End If
                ' FeatureClass receives the point input and boundaryLayer the polyline input, both
                ' through the ByRef argument of DecodeFeatureLayer.
                m_GPUtils.DecodeFeatureLayer(m_gpValue, FeatureClass, Nothing)

                pToParam = pInputValues.Element(1)

                m_gpValue = pToParam.Value

                If TypeOf (m_gpValue) Is IGPVariable Then
                    m_gpValue = m_GPUtils.UnpackGPValue((m_gpValue))
                End If
                m_GPUtils.DecodeFeatureLayer(m_gpValue, boundaryLayer, Nothing)

                pToParam = pInputValues.Element(2)
                m_gpValue = pToParam.Value

                If TypeOf (m_gpValue) Is IGPVariable Then
                    m_gpValue = m_GPUtils.UnpackGPValue(m_gpValue)
                End If
                ' The output path text is what the builder receives, and it is also used in the
                ' overwrite messages.
                Dim OutputFC As String = m_gpValue.GetAsText()
                Dim gpSetting As IGeoProcessorSettings
                gpSetting = CType(envMgr, IGeoProcessorSettings)
                Dim pOutVal As IGPValue = Nothing
                ' For an existing output, overwrite mode only remembers it for deletion; otherwise
                ' an error is added and Execute returns before anything is changed.
                If (m_GPUtils.Exists(m_gpValue)) Then
                    'delete existing outputfeatureclass

                    If (gpSetting.OverwriteOutput = True) Then

                        ' Deletion is deferred until after the checks below, so if a check fails
                        ' the existing output stays in place.
                        pOutVal = m_gpValue
                    Else
                        message.AddError(2, OutputFC + ResourceLoader.GetString(153605))
                        Return
                    End If

                End If

                pToParam = pInputValues.Element(3)
                m_gpValue = pToParam.Value
                If TypeOf (m_gpValue) Is IGPVariable Then
                    m_gpValue = m_GPUtils.UnpackGPValue(m_gpValue) 'Unpacks the value of an IGPVariable object based on the data type
                End If
                Dim distancePoint As Double
                ' CType converts the text to Double; text that cannot be converted throws, and the
                ' Catch turns that into an error message.
                distancePoint = CType(m_gpValue.GetAsText(), Double)

                ' If this sum of table entries is not 10, a message box is shown and Execute
                ' returns without deleting, building or adding anything to message.
                If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Return
                End If

                ' The extension licence check uses the same handling: show a message and return
                ' before any output is touched.
                If Not KeyTable.CheckExtension(KeyTable.GetLicenseLevel()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Return
                End If

                ' The remembered existing output is deleted only now, after every gate has passed,
                ' with a warning recorded first.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(OutputFC + ResourceLoader.GetString(153542))
                    m_GPUtils.Delete(pOutVal)
                End If

                Dim msg1 As String
                msg1 = ResourceLoader.GetString(155425)
                Dim pFilterDatasetName As String
                pFilterDatasetName = DisplayName
                Dim onlyretnew As String = ResourceLoader.GetString(155480)
                Dim bIsNew As Boolean = True

                ' The start note is written here, and bProgressOpen records it so the Catch knows
                ' it must write the closing note.
                DialogHelper.AddHistoryNote(onlyretnew, pFilterDatasetName, bIsNew)
                bProgressOpen = True

                Dim pRetOutput As IFeatureClass
                ' The builder returns the created feature class, or Nothing when it fails.
                pRetOutput = OutputBuilder.PointAngleAndPosition(FeatureClass, boundaryLayer, OutputFC, distancePoint)

                ' On Nothing, an error and a failure note plus the closing note are written, and
                ' Exit Try skips the success notes below.
                If pRetOutput Is Nothing Then
                    message.AddError(2, ResourceLoader.GetString(153836) + pFilterDatasetName + msg1)

                    DialogHelper.AddHistoryNote(ResourceLoader.GetString(54021), pFilterDatasetName, True)
                    DialogHelper.AddHistoryNote(ResourceLoader.GetString(54036), "", False)
                    Exit Try
                End If

                'Write the new featureclass in history log
                DialogHelper.AddHistoryNote(ResourceLoader.GetString(54127), pFilterDatasetName, True)
                ' The closing note is written on success, on builder failure and in the Catch, so
                ' each run that wrote a start note also gets one closing note.
                DialogHelper.AddHistoryNote(ResourceLoader.GetString(54036), "", False)

            Catch
                ' Any exception becomes one error carrying Err.Description; the closing history
                ' note is added only if the start note had been written.
                message.AddError(2, ResourceLoader.GetString(179383) + Err.Description)
                If bProgressOpen Then DialogHelper.AddHistoryNote(ResourceLoader.GetString(54036), "", False)
            End Try


        End Sub

#End Region

    End Class
End Namespace
