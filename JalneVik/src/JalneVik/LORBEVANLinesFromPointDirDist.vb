' Defines a geoprocessing tool that reads a point feature layer and builds a new polyline feature
' class of lines. Each line comes from a point, using an angle field, a distance field and two
' unit choices taken from coded string lists. ParameterInfo fixes six parameters in a set order,
' and Validate and Execute both read them by that index. Validate caches those definitions in
' m_Parameters on first use and rewrites the output parameter's schema. Execute unpacks the
' values, handles an existing output, passes everything to
' FeatureClassBuilder2.CreateLinesFromPointDirDist and reports progress on the status bar.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the host can query
''' background execution.
''' </summary>
Public Class LORBEVANLinesFromPointDirDist

    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch slot for the parameter value Validate is currently examining; it is overwritten on
    ''' every loop pass and keeps the last one afterwards.
    ''' </summary>
    Dim m_ValueFeatureSet As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled from ParameterInfo on the first Validate call and reused after
    ''' that instead of being rebuilt each time.
    ''' </summary>
    Dim m_Parameters As IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, decoding, existence checks and deletion, used by both
    ''' Validate and Execute.
    ''' </summary>
    Dim m_GPUtilities As GPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' The setter discards its value, so the property always reports what
    ''' NativeMethods.IsBackgroundEnabled returns at the moment of the read.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(37734)
        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.CreateFunctionName(98)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1084
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The resource text is appended directly to the application directory path, with no
            ' separator inserted here.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(173750)
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(5629)
        End Get
    End Property
    Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a new array on every read, in the fixed order: input point layer, output feature
    ''' class, angle field, distance field, then two coded unit strings; Validate and Execute depend
    ''' on these positions. Any exception returns Nothing rather than a partial array.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' One custom-editor class ID, shared by the two field parameters below.
            Dim pParameterClassID_CustomEditor As UID = New UIDClass
            Try
                pParameterClassID_CustomEditor.Value = ResourceLoader.GetString(152444)
                Dim parameters As IArray = New ArrayClass()
                Dim parameter As IGPParameterEdit3 = New GPParameterClass
                With parameter
                    .DataType = New GPFeatureLayerType
                    Dim pPolylineDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                    ' The domain admits only point geometry, so only point layers can be chosen as
                    ' input.
                    pPolylineDomain.AddType(esriGeometryType.esriGeometryPoint)
                    .Domain = pPolylineDomain
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(153949)
                    .Name = ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameters.Add(parameter)

                ' The output starts as an empty DEFeatureClass; Validate later clones it and sets
                ' its shape type and fields.
                parameter = New GPParameterClass
                With parameter
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(154044)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameters.Add(parameter)

                parameter = New GPParameterClass
                With parameter
                    .DataType = New FieldType
                    Dim pInputAngleDomain As IGPFieldDomain = New GPFieldDomain
                    pInputAngleDomain.AddType(esriFieldType.esriFieldTypeDouble)
                    pInputAngleDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    pInputAngleDomain.AddType(esriFieldType.esriFieldTypeSingle)
                    ' Unlike the distance field below, the angle field also accepts string fields.
                    pInputAngleDomain.AddType(esriFieldType.esriFieldTypeString)
                    pInputAngleDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    .Domain = pInputAngleDomain
                    .Value = New Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(173811)
                    .Enabled = True
                    ' The dependency uses the same resource string as the input parameter's Name,
                    ' so the field list is drawn from the chosen layer; the two strings must stay
                    ' identical.
                    .AddDependency(ResourceLoader.GetString(153976))
                    .Name = ResourceLoader.GetString(173842)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = pParameterClassID_CustomEditor
                End With
                parameters.Add(parameter)

                parameter = New GPParameterClass
                With parameter
                    .DataType = New FieldType
                    Dim pInputDistanceTumble As IGPFieldDomain = New GPFieldDomain
                    pInputDistanceTumble.AddType(esriFieldType.esriFieldTypeDouble)
                    pInputDistanceTumble.AddType(esriFieldType.esriFieldTypeInteger)
                    pInputDistanceTumble.AddType(esriFieldType.esriFieldTypeSingle)
                    pInputDistanceTumble.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    .Domain = pInputDistanceTumble
                    .Value = New Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(173873)
                    .Enabled = True
                    .AddDependency(ResourceLoader.GetString(153976))
                    .Name = ResourceLoader.GetString(173902)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = pParameterClassID_CustomEditor
                End With
                parameters.Add(parameter)

                parameter = New GPParameterClass
                With parameter
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160397)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160426)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    Dim pSimpleUnits As IGPCodedValueDomain = New GPCodedValueDomain
                    ' Each code uses the same string for value and display name, so the text
                    ' Execute reads with GetAsText is this string, passed on unchanged to the
                    ' builder.
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63743), ResourceLoader.GetString(63743))
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63770), ResourceLoader.GetString(63770))
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63267), ResourceLoader.GetString(63267))
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63797), ResourceLoader.GetString(63797))
                    .Domain = pSimpleUnits
                End With
                parameters.Add(parameter)

                parameter = New GPParameterClass
                With parameter
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160455)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160484)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    Dim pSimpleUnits As IGPCodedValueDomain = New GPCodedValueDomain
                    ' The second unit list has five choices, built the same way as the first.
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(8149), ResourceLoader.GetString(8149))
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63830), ResourceLoader.GetString(63830))
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63309), ResourceLoader.GetString(63309))
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63336), ResourceLoader.GetString(63336))
                    pSimpleUnits.AddStringCode(ResourceLoader.GetString(63353), ResourceLoader.GetString(63353))
                    .Domain = pSimpleUnits
                End With
                parameters.Add(parameter)
                Return parameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Called repeatedly by the host as parameters change, so the output schema work below has to
    ''' give the same result on each run.
    ''' </summary>
    Public Function Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim returnMessages As IGPMessages = New GPMessagesClass()

        Dim pGPParameter As IGPParameter
        Dim pInParam As IGPParameter
        Dim pError As Object
        Dim i As Integer
        Dim pInValue As IGPValue
        Dim retMessage As IGPMessage
        Dim pNewValue As IGPValue

        Dim sFieldName1 As String = String.Empty

        Try
            NativeMethods.CheckInitialization()
            ' Later calls reuse the definitions cached by the first call.
            If m_Parameters Is Nothing Then
                m_Parameters = ParameterInfo
            End If

            ' Runs the standard checks first and yields one message per parameter; the custom
            ' checks below may then replace message i.
            returnMessages = m_GPUtilities.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)

            ' Indexes the definitions and paramvalues with the same i, so both arrays must be in
            ' ParameterInfo order.
            For i = 0 To m_Parameters.Count - 1
                pGPParameter = m_Parameters.Element(i)
                pInParam = paramvalues.Element(i)
                m_ValueFeatureSet = m_GPUtilities.UnpackGPValue(pInParam)

                retMessage = returnMessages.GetMessage(i)
                ' Empty parameters skip all custom handling and keep the standard message.
                If (Not m_ValueFeatureSet.IsEmpty) Then
                    If (i = 0) Then
                        If (m_GPUtilities.Exists(m_ValueFeatureSet)) Then
                            sFieldName1 = m_ValueFeatureSet.GetAsText()
                            ' When the input's text contains the resource marker, it is converted
                            ' with PathNormalizer.GetNativePath.
                            If (sFieldName1.Contains(ResourceLoader.GetString(53818))) Then
                                sFieldName1 = PathNormalizer.GetNativePath(sFieldName1)
                            End If
                        End If
                    ElseIf (i = 1) Then
                        Dim outputDatabaseName As String
                        outputDatabaseName = m_ValueFeatureSet.GetAsText()
                        ' The output path gets the same conversion before its workspace type is
                        ' worked out.
                        If (outputDatabaseName.Contains(ResourceLoader.GetString(53818))) Then
                            outputDatabaseName = PathNormalizer.GetNativePath(outputDatabaseName)
                        End If
                        ' An empty workspace type skips the schema step, leaving the output
                        ' parameter as it was.
                        Dim outputDatabaseExtension As String = FieldHelper.GetWorkspaceType(outputDatabaseName)
                        If (outputDatabaseExtension <> String.Empty) Then
                            ' The output schema is derived from the input layer, so parameter 0 is
                            ' decoded here as a table to act as a field template.
                            pError = paramvalues.Element(0)
                            pInValue = m_GPUtilities.UnpackGPValue(pError)
                            Dim outputFeatureClass As IDETable
                            outputFeatureClass = m_GPUtilities.DecodeDETable(pInValue)
                            ' If the input cannot be decoded, validation ends early with the
                            ' messages gathered so far.
                            If outputFeatureClass Is Nothing Then
                                Return returnMessages
                            Else
                                Dim pDEFeatureClass As IDEFeatureClass = CType(outputFeatureClass, IDEFeatureClass)
                                Dim pFields As IFieldsEdit = CType(outputFeatureClass.Fields, IFieldsEdit)
                                Dim pClone As IClone = pFields
                                ' Edits a clone of the input's fields so that the input's own
                                ' field collection is never changed.
                                Dim pFieldsCopy As IFieldsEdit = pClone.Clone()
                                Dim pQueryFields As IFields = Nothing

                                ' The workspace type picks how fields are adjusted: one type maps
                                ' fields with QueryFieldsWithMap, two others use QueryFields, and
                                ' any other type replaces this parameter's message with an error.
                                If outputDatabaseExtension = ResourceLoader.GetString(62093) Then
                                    pQueryFields = FieldHelper.QueryFieldsWithMap(pFieldsCopy, Nothing)
                                ElseIf outputDatabaseExtension = ResourceLoader.GetString(66182) Or outputDatabaseExtension = ResourceLoader.GetString(62112) Then
                                    Dim mustWork As Boolean = True
                                    ' If the path check returns True while mustWork has come back
                                    ' False, the output location is rejected before any fields are
                                    ' touched.
                                    If FieldHelper.ValidateShapefilePath(outputDatabaseName, mustWork) Then
                                        If Not mustWork Then
                                            returnMessages.ReplaceError(i, 2, pGPParameter.DisplayName & ResourceLoader.GetString(155214))
                                            Return returnMessages
                                        End If
                                    End If
                                    pQueryFields = FieldHelper.QueryFields(pFieldsCopy)
                                Else
                                    returnMessages.ReplaceError(i, 2, pGPParameter.DisplayName & ResourceLoader.GetString(155366))
                                    Return returnMessages
                                End If
                                ' When the query helper returns Nothing, the unadjusted clone is
                                ' kept.
                                If (Not pQueryFields Is Nothing) Then
                                    pFieldsCopy = CType(pQueryFields, IFieldsEdit)
                                End If

                                Dim pMFieldsEdit As IFieldEdit
                                ' FindField returns -1 when the field is absent, so the integer
                                ' field is added only once, even across repeated Validate calls.
                                Dim index As Long = pFieldsCopy.FindField(ResourceLoader.GetString(64580))
                                If (index = -1) Then
                                    pMFieldsEdit = New Field
                                    pMFieldsEdit.Name = ResourceLoader.GetString(64580)
                                    pMFieldsEdit.Type = esriFieldType.esriFieldTypeInteger
                                    pFieldsCopy.AddField(pMFieldsEdit)
                                End If

                                ' Works on a clone of the output value, cast to IDEFeatureClass;
                                ' this relies on the output being the DEFeatureClass set up in
                                ' ParameterInfo.
                                Dim pNewClone As IClone = m_ValueFeatureSet
                                Dim newGPValue As IGPValue = CType(pNewClone.Clone(), IGPValue)
                                pDEFeatureClass = CType(newGPValue, IDEFeatureClass)
                                ' The output is declared as polylines, whatever shape type the
                                ' input template had.
                                pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                                outputFeatureClass = CType(pDEFeatureClass, IDETable)
                                outputFeatureClass.Fields = pFieldsCopy

                                pNewValue = outputFeatureClass
                                ' Packs the revised value back into paramvalues, so the host sees
                                ' the derived schema for the output parameter.
                                m_GPUtilities.PackGPValue(pNewValue, pInParam)
                            End If
                        End If
                    ElseIf (i = 2) Then
                    ElseIf (i = 3) Then
                    ElseIf (i = 4) Then
                    ElseIf (i = 5) Then
                    End If
                End If
            Next i

            Return returnMessages
        Catch
            ' Any exception during validation becomes one error, with Err.Description placed
            ' between two resource strings.
            returnMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return returnMessages
        End Try
    End Function


    ''' <summary>
    ''' Reads all six values first, then handles overwrite, runs the gates, and only then deletes
    ''' old output and builds the new one.
    ''' </summary>
    Public Sub Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager, message As IGPMessages) Implements IGPFunction.Execute
        Dim m_ValueTable As IGPValue
        Dim inputFeatureClass As IFeatureClass = Nothing

        Dim bProgressOpen As Boolean = False
        Try
            Dim gpParam As IGPParameter
            Dim outputFeatureClass As IFeatureClass

            ' From here on, a local m_Parameters holds the runtime values; the field keeps the
            ' definitions that Validate cached.
            Dim m_Parameters As IArray = paramvalues
            gpParam = m_Parameters.Element(0)
            m_ValueTable = gpParam.Value
            ' A value may arrive wrapped in a model variable; each parameter is unpacked the same
            ' way before use.
            If (TypeOf m_ValueTable Is IGPVariable) Then
                m_ValueTable = m_GPUtilities.UnpackGPValue(m_ValueTable)
            End If
            Dim queryFilter As IQueryFilter = Nothing
            ' Fills inputFeatureClass through its ByRef argument from the input layer value.
            m_GPUtilities.DecodeFeatureLayer(m_ValueTable, inputFeatureClass, queryFilter)
            gpParam = m_Parameters.Element(1)
            m_ValueTable = gpParam.Value
            If (TypeOf m_ValueTable Is IGPVariable) Then
                m_ValueTable = m_GPUtilities.UnpackGPValue(m_ValueTable)
            End If
            ' The output path text is used both for messages and as the builder's target name.
            Dim sOutputTableName As String = m_ValueTable.GetAsText()

            ' Check Output Env / overwriteOutput
            Dim GPEnv As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            Dim bRes As Boolean
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only recorded here; its deletion waits until after the gates
            ' below, so a failing gate leaves the existing data in place.
            If m_GPUtilities.Exists(m_ValueTable) Then
                bRes = GPEnv.OverwriteOutput
                If (bRes = True) Then
                    pOutVal = m_ValueTable
                Else
                    ' With overwrite off, the tool stops before reading the other parameters.
                    message.AddError(2, sOutputTableName & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            gpParam = m_Parameters.Element(2)
            m_ValueTable = gpParam.Value
            If (TypeOf m_ValueTable Is IGPVariable) Then
                m_ValueTable = m_GPUtilities.UnpackGPValue(m_ValueTable)
            End If
            ' The angle and distance parameters hold field names, passed as text for the builder
            ' to read per feature.
            Dim sInputAngle As String = m_ValueTable.GetAsText()

            gpParam = m_Parameters.Element(3)
            m_ValueTable = gpParam.Value
            If (TypeOf m_ValueTable Is IGPVariable) Then
                m_ValueTable = m_GPUtilities.UnpackGPValue(m_ValueTable)
            End If
            Dim sInputDistance As String = m_ValueTable.GetAsText()

            gpParam = m_Parameters.Element(4)
            m_ValueTable = gpParam.Value
            If (TypeOf m_ValueTable Is IGPVariable) Then
                m_ValueTable = m_GPUtilities.UnpackGPValue(m_ValueTable)
            End If
            Dim sInputUnits As String = m_ValueTable.GetAsText()

            gpParam = m_Parameters.Element(5)
            m_ValueTable = gpParam.Value
            If (TypeOf m_ValueTable Is IGPVariable) Then
                m_ValueTable = m_GPUtilities.UnpackGPValue(m_ValueTable)
            End If
            Dim sInputDirectionUnits As String = m_ValueTable.GetAsText()

            ' If this sum of three LookupTables.Offsets entries is not 10, the tool shows the
            ' resource error and exits before deleting or writing anything.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10) Then
                Dim initError As Boolean = NativeMethods.ShowToolError(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' The same error and early exit occur when the product code does not pass
            ' KeyTable.IsValidProduct.
            If (Not KeyTable.IsValidProduct(KeyTable.GetProductCode())) Then
                Dim ErrA As Boolean = NativeMethods.ShowToolError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The existing output, allowed by OverwriteOutput, is deleted with a warning just
            ' before the new one is created.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sOutputTableName & ResourceLoader.GetString(153542))
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim DEAccess As String = ResourceLoader.GetString(155425)
            Dim ETG As String = DisplayName
            Dim toolName As String = ResourceLoader.GetString(155480)
            Dim QueryStartTool As Boolean = True
            ' Opens the status bar entry; bProgressOpen lets the Catch block close it if the
            ' builder throws.
            Dim rtn As Boolean = DialogHelper.WriteToStatusBar(toolName, ETG, QueryStartTool)
            bProgressOpen = True
            ' Distance comes before angle in this call, the reverse of their parameter order;
            ' swapping them would read the wrong fields without any error.
            outputFeatureClass = FeatureClassBuilder2.CreateLinesFromPointDirDist(inputFeatureClass, sOutputTableName, sInputDistance, sInputAngle, sInputUnits, sInputDirectionUnits)

            ' A Nothing result is reported as an error, then the status bar gets a closing write
            ' with False and an empty text, the same close call the Catch block uses.
            If (outputFeatureClass Is Nothing) Then
                message.AddError(2, ResourceLoader.GetString(153836) & ETG & DEAccess)
                toolName = ResourceLoader.GetString(54021)
                QueryStartTool = True
                DialogHelper.WriteToStatusBar(toolName, ETG, QueryStartTool)
                toolName = ResourceLoader.GetString(54036)
                Dim passString As String = ""
                QueryStartTool = False
                rtn = DialogHelper.WriteToStatusBar(toolName, passString, QueryStartTool)
                Exit Sub
            Else
                ' On success, a completion text is written, then the status bar is closed with the
                ' same False call.
                Dim passString As String = ResourceLoader.GetString(54127)
                QueryStartTool = True
                DialogHelper.WriteToStatusBar(passString, ETG, QueryStartTool)
                passString = ResourceLoader.GetString(54036)
                toolName = ""
                QueryStartTool = False
                rtn = DialogHelper.WriteToStatusBar(passString, toolName, QueryStartTool)
            End If
        Catch
            ' Any exception in Execute becomes an error carrying Err.Description, and the status
            ' bar is closed only if it was opened.
            message.AddError(2, ResourceLoader.GetString(173931) & Err.Description)
            If bProgressOpen Then DialogHelper.WriteToStatusBar(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
