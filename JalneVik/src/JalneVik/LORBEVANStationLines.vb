' Defines a geoprocessing tool that turns a polyline feature layer into an output feature class by
' calling BufferBuilder.ETStationLines. ParameterInfo declares six parameters in a fixed order,
' and Validate and Execute both read paramValues by that same position, so the three must stay in
' step. Validate first runs the framework's own checks, then walks the parameters by index. It
' decodes the input layer at position 0 so that position 4 can test it, and it derives the output
' schema at position 1. Execute reads the values again, handles an existing output according to
' the overwrite setting, checks product and licence, runs the builder and logs progress to a
' report dialog.
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Implementing IGPFunction and IGPToolBackground lets the geoprocessing framework host this class
''' as a tool and ask whether it may run in the background.
''' </summary>
Public Class LORBEVANStationLines
    Implements IGPFunction
    Implements IGPToolBackground
    '-------------------------TOOL BACKGROUND-----------------------------------

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' Background availability is recomputed from NativeMethods.IsBackgroundAllowed on
            ' every read, and assignments through the setter have no effect on it.
            CanRunInBackground = NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Scratch value reused by Validate and Execute: each parameter is unpacked into it in turn, so
    ''' it only holds whichever parameter was read last.
    ''' </summary>
    Private input As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Schema array that Validate fills lazily on its first call; Execute declares a local of the
    ''' same name that hides this field.
    ''' </summary>
    Private parameterInfo As IArray
    ''' <summary>
    ''' A single GPUtilities instance serves every unpack, existence check, decode, pack and delete
    ''' in this class.
    ''' </summary>
    Private m_gUtils As ESRI.ArcGIS.Geoprocessing.IGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Besides naming the tool, this text becomes the report caption in Execute.
            IGPFunction_DisplayName = ResourceLoader.GetString(37141)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.GetMyFullName(97)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1128
        End Get
    End Property


    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended straight to the application directory path, so it
            ' must carry any path separator itself.
            IGPFunction_HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ResourceLoader.GetString(175072)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = ResourceLoader.GetString(5594)
        End Get
    End Property


    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its default parameter dialog.
            Return Nothing
        End Get
    End Property


    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        IGPFunction_GetRenderer = Nothing
    End Function


    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is delegated to KeyTable; Execute separately checks extension availability
        ' before doing any work.
        IGPFunction_IsLicensed = KeyTable.IsFunctionEnabled()
    End Function


    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the schema yields Nothing rather than a partial array,
            ' and Validate would then fail on its first use of the count.
            Try
                Dim paramArr As IArray = New ArrayClass
                '0 Input Line Feature Class
                Dim inFeatureClass As IGPFeatureClassDomain
                ' Parameter 0 accepts a feature layer whose domain admits only polyline geometry.
                Dim inParameter As IGPParameterEdit = New GPParameterClass
                    inFeatureClass = New GPFeatureClassDomainClass
                    inFeatureClass.AddType(esriGeometryType.esriGeometryPolyline)
                    inParameter.DataType = New GPFeatureLayerType
                    inParameter.Domain = inFeatureClass
                    inParameter.Value = New GPFeatureLayer
                    inParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    inParameter.DisplayName = ResourceLoader.GetString(153949)
                    inParameter.Name = ResourceLoader.GetString(153976)
                    inParameter.Enabled = True
                    inParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    paramArr.Add(inParameter)

                    '1 Output Feature Class
                inParameter = New GPParameterClass
                    ' Parameter 1 starts as an empty DEFeatureClass; Validate later replaces its
                    ' shape type and field set with a derived schema.
                    inParameter.DataType = New DEFeatureClassType
                    inParameter.Value = New DEFeatureClass
                    inParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    inParameter.DisplayName = ResourceLoader.GetString(154003)
                    inParameter.Enabled = True
                    inParameter.Name = ResourceLoader.GetString(154044)
                    inParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    paramArr.Add(inParameter)

                    '2 Measure Differences
                inParameter = New GPParameterClass
                    ' Parameter 2 accepts any double here; Validate adds an error for negative
                    ' values, while zero passes.
                    inParameter.DataType = New GPDoubleType
                    inParameter.Value = New GPDouble
                    inParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    inParameter.DisplayName = ResourceLoader.GetString(175115)
                    inParameter.Enabled = True
                    inParameter.Name = ResourceLoader.GetString(175148)
                    inParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    paramArr.Add(inParameter)

                    '3 Cartography
                inParameter = New GPParameterClass
                    inParameter.DataType = New GPStringType
                    inParameter.Value = New GPString
                    inParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    inParameter.DisplayName = ResourceLoader.GetString(175181)
                    inParameter.Enabled = True
                    inParameter.Name = ResourceLoader.GetString(55550)
                    inParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each code uses the same resource text as both value and label, so the value
                ' Execute reads equals the text the user picked. Validate performs no check for
                ' this parameter.
                Dim pCodeValDom2 As IGPCodedValueDomain = New GPCodedValueDomainClass
                    pCodeValDom2.AddStringCode(ResourceLoader.GetString(55840), ResourceLoader.GetString(55840))
                    pCodeValDom2.AddStringCode(ResourceLoader.GetString(55820), ResourceLoader.GetString(55820))
                    pCodeValDom2.AddStringCode(ResourceLoader.GetString(55829), ResourceLoader.GetString(55829))
                    inParameter.Domain = pCodeValDom2
                    paramArr.Add(inParameter)

                    '4 Sorting
                    inParameter = New GPParameterClass
                    ' Validate and Execute only look at the first character of the chosen text, so
                    ' the sort codes are told apart by their first letter alone.
                    inParameter.DataType = New GPStringType
                    inParameter.Value = New GPString
                    inParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    inParameter.DisplayName = ResourceLoader.GetString(175218)
                    inParameter.Enabled = True
                    inParameter.Name = ResourceLoader.GetString(175249)
                    inParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' A fresh coded domain is needed so that parameter 3's codes are not carried
                    ' over to this parameter.
                    pCodeValDom2 = New GPCodedValueDomainClass
                    pCodeValDom2 = New GPCodedValueDomainClass
                    pCodeValDom2.AddStringCode(ResourceLoader.GetString(56010), ResourceLoader.GetString(56010))
                    pCodeValDom2.AddStringCode(ResourceLoader.GetString(56027), ResourceLoader.GetString(56027))
                    pCodeValDom2.AddStringCode(ResourceLoader.GetString(56044), ResourceLoader.GetString(56044))
                    inParameter.Domain = pCodeValDom2
                    paramArr.Add(inParameter)

                    '5 Measure interval
                    inParameter = New GPParameterClass
                    inParameter.DataType = New GPDoubleType
                    inParameter.Value = New GPDouble
                    inParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    inParameter.DisplayName = ResourceLoader.GetString(175272)
                    inParameter.Enabled = True
                    inParameter.Name = ResourceLoader.GetString(175313)
                    ' Being optional, this may be left empty; Execute then passes 0, and Validate
                    ' adds an error only when parameter 4's first character matches one particular
                    ' code.
                    inParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    paramArr.Add(inParameter)

                    ' Return the paramArr.
                    Return paramArr
                Catch
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Returns the framework's messages for this pass, replacing some entries with this tool's
        ''' own errors. Index 0 must be visited before index 4, and index 4 before index 5, because
        ''' later positions use values that earlier iterations store in locals.
        ''' </summary>
        Private Function IGPFunction_Validate(ByVal paramValues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            IGPFunction_Validate = Nothing
            Dim m_inputFeatureClass1 As IFeatureClass = Nothing
            Dim cartoParam As IGPParameter
            Dim gpMessages As IGPMessages = New GPMessagesClass
            Dim gpMessage As IGPMessage
            Dim pinParameter As IGPParameter, poutParameter As IGPParameter
            Dim Cartography As String = String.Empty
            Try
                NativeMethods.DisableUI()
                ' If ParameterInfo returned Nothing, the loop bound below throws, and the Catch
                ' turns that into a single general error.
                If parameterInfo Is Nothing Then parameterInfo = IGPFunction_ParameterInfo
                'Initialize the gpMessages variable and take into account any errors that may be encountered 
                'because of the Data types or domains assigned in ParameterInfo.
                gpMessages = m_gUtils.InternalValidate(parameterInfo, paramValues, updateValues, True, envMgr)
                'Iterate through the paramValues array. At this point, all of the parameter objects have schema information
                'assigned to them from ParameterInfo. 
                Dim i As Integer
                ' The loop runs over the schema's count and assumes paramValues has the same
                ' length and order.
                For i = 0 To parameterInfo.Count - 1 Step 1
                    pinParameter = parameterInfo.Element(i)
                    poutParameter = paramValues.Element(i)
                    'Use the GPUtilities object to open the tables and feature classes from the Value() property
                    input = m_gUtils.UnpackGPValue(poutParameter)
                    'Get the GPMessage associated with the current parameter.
                    gpMessage = gpMessages.GetMessage(i)
                    ' Empty values skip every check except the required-interval rule for index 5
                    ' in the Else branch.
                    If input.IsEmpty = False Then
                        If i = 0 Then
                            ' A non-existent input leaves m_inputFeatureClass1 as Nothing, so the
                            ' table checks at index 4 are skipped.
                            If m_gUtils.Exists(input) = True Then
                                Dim pName As String = input.GetAsText
                                If pName.Contains(ResourceLoader.GetString(53818)) Then pName = PathNormalizer.ReturnWorkspacePath(pName)
                                m_gUtils.DecodeFeatureLayer(input, m_inputFeatureClass1, Nothing) 'always returns the FC not the path
                            End If
                        ElseIf i = 1 Then
                            ' The output path is normalised when it contains the marker text, and
                            ' its base name then selects which fields are removed from the
                            ' template.
                            Dim output As String = input.GetAsText
                            If output.Contains(ResourceLoader.GetString(53818)) Then output = PathNormalizer.ReturnWorkspacePath(output)
                            Dim sBaseName As String = FieldHelper.GetBaseName(output)
                            ' With an empty base name no schema is derived, and the output
                            ' parameter keeps whatever value it already had.
                            If Not sBaseName = String.Empty Then
                                'define a gp feature class
                                cartoParam = paramValues.Element(0)
                                Dim cartoValue As IGPValue = m_gUtils.UnpackGPValue(cartoParam)
                                Dim pduDEFeatureClass As IDETable = m_gUtils.DecodeDETable(cartoValue)
                                If pduDEFeatureClass Is Nothing Then
                                    ' If the input cannot be decoded as a table, the loop ends
                                    ' here, so the checks for indices 2 to 5 do not run in this
                                    ' pass.
                                    Exit For
                                Else
                                    Dim pDEFeatureClass As IDEFeatureClass = pduDEFeatureClass
                                    Dim outDEFields As IFieldsEdit = pduDEFeatureClass.Fields
                                    ' check the cartography field as prior to pu measures must not have a from and to measure
                                    Dim pFeatureClassName1 As IClone = outDEFields
                                    ' Editing a clone keeps the input layer's own field collection
                                    ' unchanged.
                                    Dim pNewFDSObjectClassFields As IFieldsEdit = pFeatureClassName1.Clone
                                    Dim pNewFDSObjectClassFields1 As IFields = Nothing
                                    ' One base name strips the from/to point fields, and either of
                                    ' two others strips integer fields after a double check; any
                                    ' other name keeps every template field.
                                    If sBaseName = ResourceLoader.GetString(62093) Then
                                        pNewFDSObjectClassFields1 = FieldHelper.DeleteFromPointToFields(pNewFDSObjectClassFields, Nothing)
                                    ElseIf sBaseName = ResourceLoader.GetString(66182) Or sBaseName = ResourceLoader.GetString(62112) Then
                                        Dim bUse11 As Boolean = True
                                        ' When CheckDouble11 fails, an error is added only if
                                        ' bUse11 came back True, but in both cases the loop ends,
                                        ' skipping indices 2 to 5.
                                        If FieldHelper.CheckDouble11(input.GetAsText, bUse11) = False Then
                                            If bUse11 = False Then
                                            Else
                                                gpMessages.ReplaceError(i, 2, pinParameter.DisplayName & ResourceLoader.GetString(155214))
                                            End If
                                            Exit For
                                        End If
                                        pNewFDSObjectClassFields1 = FieldHelper.DeleteIntegerFields(pNewFDSObjectClassFields)
                                    End If
                                    ' A helper that returns Nothing leaves the cloned field set as
                                    ' it was.
                                    If Not pNewFDSObjectClassFields1 Is Nothing Then pNewFDSObjectClassFields = pNewFDSObjectClassFields1

                                    ' Four fields are appended only if no field of that name
                                    ' exists, one integer and three doubles. For example, a
                                    ' template that already has the integer field gains just the
                                    ' three double fields. A field that already exists keeps its
                                    ' own type.
                                    Dim fieldPOSNr As Long = pNewFDSObjectClassFields.FindField(ResourceLoader.GetString(64580))
                                    If fieldPOSNr = -1 Then
                                        Dim pNewField As IFieldEdit = New Field
                                        pNewField.Name = ResourceLoader.GetString(64580)
                                        pNewField.Type = esriFieldType.esriFieldTypeInteger
                                        pNewFDSObjectClassFields.AddField(pNewField)
                                    End If
                                    fieldPOSNr = pNewFDSObjectClassFields.FindField(ResourceLoader.GetString(91182))
                                    If fieldPOSNr = -1 Then
                                        Dim pNewField As IFieldEdit = New Field
                                        pNewField.Name = ResourceLoader.GetString(91182)
                                        pNewField.Type = esriFieldType.esriFieldTypeDouble
                                        pNewFDSObjectClassFields.AddField(pNewField)
                                    End If
                                    fieldPOSNr = pNewFDSObjectClassFields.FindField(ResourceLoader.GetString(105364))
                                    If fieldPOSNr = -1 Then
                                        Dim pNewField As IFieldEdit = New Field
                                        pNewField.Name = ResourceLoader.GetString(105364)
                                        pNewField.Type = esriFieldType.esriFieldTypeDouble
                                        pNewFDSObjectClassFields.AddField(pNewField)
                                    End If
                                    fieldPOSNr = pNewFDSObjectClassFields.FindField(ResourceLoader.GetString(82458))
                                    If fieldPOSNr = -1 Then
                                        Dim pNewField As IFieldEdit = New Field
                                        pNewField.Name = ResourceLoader.GetString(82458)
                                        pNewField.Type = esriFieldType.esriFieldTypeDouble
                                        pNewFDSObjectClassFields.AddField(pNewField)
                                    End If
                                    'gp value
                                    Dim pClone As IClone = input
                                    ' At this point input holds the output value from index 1. It
                                    ' is cloned, given polyline shape and the new fields, and
                                    ' packed back into the output parameter so the derived schema
                                    ' is shown before Execute runs.
                                    Dim outValue3 As IGPValue = CType(pClone.Clone, IGPValue)
                                    Dim outputPUFClassName2 As IDEFeatureClass = outValue3
                                    outputPUFClassName2.ShapeType = esriGeometryType.esriGeometryPolyline
                                    Dim outputPUClassName1 As IDETable = outputPUFClassName2
                                    outputPUClassName1.Fields = pNewFDSObjectClassFields
                                    outValue3 = outputPUClassName1
                                    m_gUtils.PackGPValue(outValue3, poutParameter)
                                End If
                            End If
                        ElseIf i = 2 Then
                            ' Non-numeric text makes CDbl throw, which the Catch reports as a
                            ' general validation error.
                            If CDbl(input.GetAsText) < 0 Then gpMessages.ReplaceError(i, 2, pinParameter.DisplayName & ResourceLoader.GetString(153445))
                        ElseIf i = 3 Then
                        ElseIf i = 4 Then
                            ' Despite the variable's name, this is the first character of the sort
                            ' parameter; two of its codes each run a native check against the
                            ' decoded input class.
                            Cartography = Left(input.GetAsText, 1)
                            If Not m_inputFeatureClass1 Is Nothing Then
                                If Cartography = ResourceLoader.GetString(55207) Then
                                    If NativeMethods.CheckTableFromToM(m_inputFeatureClass1) = False Then gpMessages.ReplaceError(i, 2, ResourceLoader.GetString(175338))
                                ElseIf Cartography = ResourceLoader.GetString(55210) Then
                                    If NativeMethods.CheckTableForAuto(m_inputFeatureClass1) = False Then gpMessages.ReplaceError(i, 2, ResourceLoader.GetString(175421))
                                End If
                            End If
                        ElseIf i = 5 Then
                            If CDbl(input.GetAsText) < 0 Then gpMessages.ReplaceError(i, 2, pinParameter.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    Else
                        ' Cartography was set at index 4 earlier in this same pass, and it stays
                        ' String.Empty if parameter 4 was empty. So a missing interval is an error
                        ' only for the one sort code compared here.
                        If i = 5 Then
                            If Cartography = ResourceLoader.GetString(94100) Then
                                gpMessages.ReplaceError(i, 2, ResourceLoader.GetString(175504))
                            End If
                        End If
                    End If
                Next i
                ' Assign the filled in gpMessage to the IGPFunction Validate method.
                IGPFunction_Validate = gpMessages
            Catch
                ' Any exception is reported as one error built from Err.Description, and the
                ' messages gathered so far are still returned.
                gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
                IGPFunction_Validate = gpMessages
            End Try
        End Function

    ''' <summary>
    ''' Reads the parameters by position, then runs the version and licence checks before deleting
    ''' anything. Only after that does it call the builder, so a failed check leaves an existing
    ''' output in place.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramValues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Receives the input polyline class decoded from parameter 0; this is the source handed to
        ' the builder.
        Dim outputPUFDSFC1 As IFeatureClass = Nothing
        ' Tells the Catch whether a report entry was opened, so the closing entry is written only
        ' after the first report call has succeeded.
        Dim bReportOpen As Boolean = False
        Try

            'Set the parameter values to a local object; the module level definitions stay
            Dim parameterInfo As ESRI.ArcGIS.esriSystem.IArray = paramValues

            'Assign accoring to the "name" of each input parameter according to the idx
            Dim param As IGPParameter = parameterInfo.Element(0)
            input = param.Value

            'UnpackGPValue ensures that we get the value whether it's a direct value or derived from a GPVariable...
            If TypeOf input Is IGPVariable Then
                ' Unpacking resolves model variables to their underlying value; direct values are
                ' used as they are.
                input = m_gUtils.UnpackGPValue(input)
            End If

            'Decode the dataset from the GPValue. The dataset will be returned according to the GPValue type and 
            'based on the first table or feature class in the hierarchy.
            m_gUtils.DecodeFeatureLayer(input, outputPUFDSFC1, Nothing)
            'SECOND PARAMETER
            param = parameterInfo.Element(1)
            input = param.Value
            If TypeOf input Is IGPVariable Then input = m_gUtils.UnpackGPValue(input)
            ' The builder receives the output's text rather than a dataset object, and creates the
            ' result from that name.
            Dim sFCName As String = input.GetAsText
            ' The environment manager is cast to IGeoProcessorSettings only to read
            ' OverwriteOutput.
            Dim gpEnvironmentMgr As IGeoProcessorSettings = envMgr
            ' With overwrite on, an existing output is deleted once the other parameters are read
            ' and the checks below have passed.
            ' With it off, Exit Try skips all remaining work and the Catch, so only the error is
            ' reported.
            Dim pOutVal As IGPValue = Nothing
            If m_gUtils.Exists(input) = True Then
                If gpEnvironmentMgr.OverwriteOutput Then
                    pOutVal = input
                Else
                    message.AddError(2, sFCName & ResourceLoader.GetString(153605))
                    Exit Try
                End If
            End If

            'THIRD PARAMETER
            param = parameterInfo.Element(2)
            input = param.Value
            If TypeOf input Is IGPVariable Then input = m_gUtils.UnpackGPValue(input)
            ' Non-numeric text makes CDbl throw, which ends in the Catch's error message.
            Dim dMeasureDiffRPU As Double = CDbl(input.GetAsText)

            'FOURTH PARAMETER
            param = parameterInfo.Element(3)
            input = param.Value
            If TypeOf input Is IGPVariable Then input = m_gUtils.UnpackGPValue(input)
            ' The full cartography text is passed on, unlike the sort value below, which is cut to
            ' its first character.
            Dim sCartography As String = input.GetAsText

            'FIFTH PARAMETER
            param = parameterInfo.Element(4)
            input = param.Value
            If TypeOf input Is IGPVariable Then input = m_gUtils.UnpackGPValue(input)
            ' Only the first character reaches the builder, matching how Validate compares the
            ' sort choice.
            Dim sSort As String = Left(input.GetAsText, 1)

            'LAST PARAMETER
            Dim dMeasureInterval As Double
            param = parameterInfo.Element(5)
            input = param.Value
            If TypeOf input Is IGPVariable Then input = m_gUtils.UnpackGPValue(input)
            ' An empty or non-numeric line length becomes 0, which the builder reads as the station
            ' distance. Negative values are not rejected here; only Validate reports them.
            If input.IsEmpty = False Then
                If IsNumeric(input.GetAsText) = True Then
                    ' For example, "12.5" gives 12.5, while "abc" or an empty value gives 0.
                    dMeasureInterval = CDbl(input.GetAsText)
                Else
                    dMeasureInterval = 0
                End If
            Else
                dMeasureInterval = 0
            End If

            'VERSION CHECK
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10 Then
            Else
                ' Exit Sub skips the output deletion below, so an existing output survives a
                ' failed check, and no error is added to message here.
                NativeMethods.ProductOptionError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            'LICENSE CHECK
            If KeyTable.CheckExtension(KeyTable.GetAvailability()) = False Then
                ' The result of ProductOptionError is not used; the method simply stops before
                ' touching the output.
                Dim bProduct As Boolean = NativeMethods.ProductOptionError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only after both checks have passed, and a warning naming the output
            ' is logged first.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sFCName & ResourceLoader.GetString(153542))
                m_gUtils.Delete(pOutVal)
            End If

            Dim completeMessage As String = ResourceLoader.GetString(155425)
            Dim toolCaption As String = IGPFunction_DisplayName
            Dim reportAddingFields As String = ResourceLoader.GetString(155480)
            Dim bReportAddingFields As Boolean = True

            ' bReportOpen is set only after this call returns, so a failure inside it does not
            ' trigger the Catch's closing entry.
            DialogHelper.AddReportAction(reportAddingFields, toolCaption, bReportAddingFields)
            bReportOpen = True
            ' The builder signals failure by returning Nothing rather than by throwing, which is
            ' handled by the error branch below.
            Dim outputPUFDSFC2 As IFeatureClass = BufferBuilder.ETStationLines(outputPUFDSFC1, sFCName, dMeasureDiffRPU, sCartography, sSort, dMeasureInterval)
            If outputPUFDSFC2 Is Nothing Then
                ' On failure an error goes to the geoprocessing messages and the report also
                ' records the failure, followed by the same final entry the Catch writes.
                message.AddError(2, ResourceLoader.GetString(153836) & toolCaption & completeMessage)
                reportAddingFields = ResourceLoader.GetString(54021)
                bReportAddingFields = DialogHelper.AddReportAction(reportAddingFields, toolCaption, True)
                reportAddingFields = ResourceLoader.GetString(54036)
                bReportAddingFields = DialogHelper.AddReportAction(reportAddingFields, "", False)
            Else
                reportAddingFields = ResourceLoader.GetString(54127)
                DialogHelper.AddReportAction(reportAddingFields, toolCaption, True)
                reportAddingFields = ResourceLoader.GetString(54036)
                ' The success path ends with the same empty-caption final entry as the failure
                ' path.
                bReportAddingFields = DialogHelper.AddReportAction(reportAddingFields, "", False)
            End If
        Catch
            ' Any exception is reported with Err.Description, and the report gets its final entry
            ' only if it had been opened.
            message.AddError(2, ResourceLoader.GetString(175634) & Err.Description)
            If bReportOpen Then DialogHelper.AddReportAction(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
