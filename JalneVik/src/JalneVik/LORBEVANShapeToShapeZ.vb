' Turns a tool's inputs (a feature layer, a numeric field name and an optional flag) into a new
' output feature class built by FeatureClassBuilder2.PolygonToShape. ParameterInfo fixes the four
' parameters by position, and both Validate and Execute read them by those same indexes. Validate
' caches that definition, runs the framework's internal validation, then builds a Z-enabled output
' schema from the input's fields and packs it into the output parameter. Execute unpacks the four
' values, handles an existing output, runs two gating checks, deletes any existing output only
' after they pass, and brackets the build with license-log entries.
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports App
Imports App.ResourceLoader

Namespace JalneVik

Public Class LORBEVANShapeToShapeZ
    Implements IGPFunction
    Implements IGPToolBackground
    ''' <summary>
    ''' Shared scratch value: Validate overwrites it with each parameter's unpacked value in turn,
    ''' so after the loop it holds only the last one.
    ''' </summary>
    Private input_value As IGPValue
    ''' <summary>
    ''' Cached parameter definitions, filled on the first Validate call; Execute declares a local of
    ''' the same name and never reads this field.
    ''' </summary>
    Private gpParamArray As IArray
    Private gpUtilities As GPUtilities = New GPUtilities

    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter discards its value, so the result always comes from
            ' NativeMethods.AllowsFileOperations.
            Return NativeMethods.AllowsFileOperations()
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return GetMessageString(32443)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(86), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1035
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & GetMessageString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return GetMessageString(163883)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
        Get
            Return GetMessageString(5057)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.CheckProduct()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Only the numeric-field parameter (index 2) uses this control CLSID.
            Dim controlclsid As New UID
            Try
                controlclsid.Value = GetMessageString(152444)

                ' Add order sets the indexes 0 to 3 that Validate and Execute read by position, so
                ' reordering or inserting parameters shifts every later index in both methods.
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim param As IGPParameterEdit

                '0 - Input shapefile
                param = New GPParameter
                param.DataType = New GPFeatureLayerType
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = GetMessageString(153949)
                param.Name = GetMessageString(153976)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(param)

                '1 - Output feature class
                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = GetMessageString(154003)
                param.Enabled = True
                param.Name = GetMessageString(154044)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(param)

                '2 - Numeric field
                param = New GPParameter
                ' The domain limits the choice to the four numeric field types, so text, date and
                ' geometry fields are not offered.
                param.DataType = New FieldType
                Dim domain As New GPFieldDomain
                domain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                domain.AddType(esriFieldType.esriFieldTypeInteger)
                domain.AddType(esriFieldType.esriFieldTypeSingle)
                domain.AddType(esriFieldType.esriFieldTypeDouble)
                param.Domain = domain
                param.Value = New Field
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = GetMessageString(162316)
                param.Enabled = True
                ' The dependency uses the same message id as parameter 0's Name, which is what
                ' ties the field list to the chosen input layer; if either id changes, the two
                ' must stay equal.
                param.AddDependency(GetMessageString(153976))
                param.Name = GetMessageString(161758)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                param.ControlCLSID = controlclsid
                parameters.Add(param)

                '3 - Constant
                param = New GPParameter
                param.DataType = New GPBooleanType
                param.Value = New GPBoolean
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = GetMessageString(163928)
                param.Enabled = True
                param.Name = GetMessageString(163939)
                ' Optional, so Execute can receive an empty boolean here and reads its Value as it
                ' stands.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(param)

                Return parameters

            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        ' Replaced by InternalValidate's result; this first instance is only returned from the
        ' Catch if the failure happens before that call.
        Dim errors As IGPMessages = New GPMessagesClass
        Dim sMessage As String = String.Empty
        Dim gpParam As IGPParameter, gpParamOriginal As IGPParameter
        Dim i As Integer

        Try
            'test for license
            NativeMethods.ValidateLicense()

            Dim gpMessage As IGPMessage

            ' Built once and cached; Execute reads the runtime values from its own local array.
            If gpParamArray Is Nothing Then
                ' ParameterInfo is built only once per instance; later calls reuse the cached
                ' array.
                gpParamArray = (CType(Me, IGPFunction)).ParameterInfo
            End If

            'let the toolvalidator check the uservalue
            errors = gpUtilities.InternalValidate(gpParamArray, paramvalues, updateValues, True, envMgr)

            'loop through all the parameters
            For i = 0 To gpParamArray.Count - 1
                ' Definitions come from the cache, values from the caller's array at the same
                ' index; the message at index i is the one replaced when an error is found.
                gpParam = CType(gpParamArray.Element(i), IGPParameter)
                gpParamOriginal = CType(paramvalues.Element(i), IGPParameter)
                input_value = gpUtilities.UnpackGPValue(gpParamOriginal)

                gpMessage = errors.GetMessage(i)

                'first parameter is an existing shape file
                If (Not input_value.IsEmpty) Then
                    If (i = 0) Then
                        If (gpUtilities.Exists(input_value)) Then
                            sMessage = input_value.GetAsText()
                            If (sMessage.Contains(GetMessageString(53818))) Then
                                sMessage = PathNormalizer.StrReplace(sMessage)
                            End If
                        End If
                    ElseIf (i = 1) Then
                        'second parameters is a shape file not existing
                        Dim path As String = input_value.GetAsText()
                        ' The path is normalized first, so the extension check below sees the
                        ' rewritten path.
                        If (path.Contains(GetMessageString(53818))) Then
                            path = PathNormalizer.StrReplace(path)
                        End If
                        Dim extension As String = FieldHelper.GetExtensionFromPath(path)

                        ' With no extension on the output path, no schema is built or packed, and
                        ' the loop moves on.
                        If (Not (extension = String.Empty)) Then
                            Dim attGPPrm As IGPParameter = paramvalues.Element(0)
                            Dim attGPVal As IGPValue = gpUtilities.UnpackGPValue(attGPPrm)
                            Dim inDE As IDETable = gpUtilities.DecodeDETable(attGPVal)
                            ' If the input cannot be decoded as a table, Exit For stops all
                            ' remaining checks and only InternalValidate's messages are returned.
                            If (inDE Is Nothing) Then
                                Exit For
                            End If
                            Dim inDEFC As IDEFeatureClass = inDE
                            Dim inDEFields As IFieldsEdit = inDE.Fields
                            Dim inDEClone As IClone = inDEFields
                            ' The fields are cloned so the output schema can be edited without
                            ' changing the input's field set.
                            Dim outDEFields As IFieldsEdit = inDEClone.Clone
                            Dim templateFields As IFields = Nothing
                            ' Extension decides the schema: the first recognized extension derives
                            ' fields directly, the other two are checked for existence and take
                            ' fields from the repository, and anything else gets an error on this
                            ' parameter and stops the loop.
                            If (extension = GetMessageString(62093)) Then
                                templateFields = FieldHelper.CalculateTableStructure(outDEFields, Nothing)
                            ElseIf (extension = GetMessageString(66182) Or extension = GetMessageString(62112)) Then
                                Dim bExist As Boolean = True
                                ' When the helper returns True and sets bExist to False, the
                                ' output's message becomes an error and validation stops without
                                ' building a schema.
                                If FieldHelper.IsShapeFileAlreadyExists(path, bExist) Then
                                    If (Not bExist) Then
                                        errors.ReplaceError(i, 2, (gpParam.DisplayName + GetMessageString(155214)))
                                        Exit For
                                    End If
                                End If
                                templateFields = FieldHelper.CalculateTableStructureFromRepository(outDEFields)
                            Else
                                errors.ReplaceError(i, 2, (gpParam.DisplayName + GetMessageString(155366)))
                                Exit For
                            End If
                            ' A Nothing result from either helper leaves the cloned input fields
                            ' as the output schema.
                            If Not (templateFields Is Nothing) Then
                                outDEFields = CType(templateFields, IFieldsEdit)
                            End If

                            ' FindField returns -1 when the name is absent, so the integer field
                            ' is added only once; if it already sits at, say, index 3, nothing
                            ' changes, and repeated validation does not duplicate it.
                            Dim fieldExistState As Long = outDEFields.FindField(GetMessageString(64580))
                            If fieldExistState = -1 Then
                                Dim fieldEdit As IFieldEdit = New FieldClass
                                fieldEdit.Name = GetMessageString(64580)
                                fieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                outDEFields.AddField(fieldEdit)
                            End If

                            ' The output value is cloned, given the input's shape type, HasZ set
                            ' to True and the new fields, then packed back into the caller's
                            ' parameter so the framework sees the output schema before the tool
                            ' runs.
                            inDEClone = input_value
                            Dim inDEPrecValue As IGPValue = inDEClone.Clone()
                            Dim inDEFeatureClass As IDEFeatureClass = inDEPrecValue
                            inDEFeatureClass.ShapeType = inDEFC.ShapeType
                            inDEFeatureClass.HasZ = True
                            inDE = inDEFeatureClass
                            inDE.Fields = outDEFields
                            inDEPrecValue = inDE
                            gpUtilities.PackGPValue(inDEPrecValue, gpParamOriginal)
                        End If
                    ElseIf (i = 2) Then
                    End If
                End If
            Next

            Return errors
        Catch
            ' Any exception in validation becomes one error message carrying Err.Description, and
            ' the messages gathered so far are still returned.
            errors.AddError(2, GetMessageString(153516) + Err.Description + GetMessageString(153523))
            Return errors
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        ' Declared outside Try so DecodeFeatureLayer can fill it by reference.
        Dim pFClass As IFeatureClass = Nothing
        ' Set only after the first license-log entry is written, so the Catch writes the final
        ' entry only when logging has begun.
        Dim bLogOpen As Boolean = False
        Try
            '--------------
            'Get Parameters
            '--------------
            Dim gpParamArray As IArray = paramvalues
            ' Each position is read the same way: take the parameter's value and, if it is a
            ' variable, unpack it to the underlying value.
            Dim gpParam As IGPParameter = gpParamArray.Element(0)
            Dim inputValue As IGPValue = gpParam.Value
            Dim inputPath As String

            If (TypeOf inputValue Is IGPVariable) Then
                inputValue = gpUtilities.UnpackGPValue(inputValue)
            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills pFClass and pQueryFilter by reference from the input layer value.
            gpUtilities.DecodeFeatureLayer(inputValue, pFClass, pQueryFilter)


            gpParam = gpParamArray.Element(1)
            inputValue = gpParam.Value

            If (TypeOf inputValue Is IGPVariable) Then
                inputValue = gpUtilities.UnpackGPValue(inputValue)
            End If

            inputPath = inputValue.GetAsText()
            Dim gpEnvMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' With overwrite on, the existing output is deleted before the new class is built,
            ' once the checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output either fails the run at once, before anything is written, or,
            ' with OverwriteOutput on, is kept in pOutVal for deletion later.
            If gpUtilities.Exists(inputValue) Then
                If (gpEnvMgr.OverwriteOutput) Then
                    pOutVal = inputValue
                Else
                    message.AddError(2, (inputPath + GetMessageString(153605))) 'Output file already exists
                    Exit Sub
                End If
            End If

            gpParam = gpParamArray.Element(2)
            inputValue = gpParam.Value

            If (TypeOf inputValue Is IGPVariable) Then
                inputValue = gpUtilities.UnpackGPValue(inputValue)
            End If

            Dim inAttrName As String = inputValue.GetAsText()

            gpParam = gpParamArray.Element(3)
            inputValue = gpParam.Value

            If (TypeOf inputValue Is IGPVariable) Then
                inputValue = gpUtilities.UnpackGPValue(inputValue)
            End If

            ' The cast assumes parameter 3's unpacked value implements IGPBoolean.
            Dim inConstantbool As IGPBoolean = inputValue
            Dim inConstant As Boolean = inConstantbool.Value

            ' When the sum of these table entries is not 10, the run writes a log line and returns
            ' without adding any geoprocessing message and without touching an existing output.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.WriteLog(GetMessageString(148))
                Return
            End If

            ' A failed product check follows the same path: log line, silent return, output
            ' untouched.
            If Not KeyTable.ValidCheck(KeyTable.GetProductInfo()) Then
                NativeMethods.WriteLog(GetMessageString(148))
                Return
            End If


            ' Deletion happens only after both checks above pass, so a run stopped by them leaves
            ' the old output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(inputPath + GetMessageString(153542)) 'Output file already exists - Overwrite active
                gpUtilities.Delete(pOutVal)
            End If

            Dim strErrorMsg As String = GetMessageString(155425)
            Dim processName As String = DisplayName
            ' The start entry is written before the build; every later exit writes a closing entry
            ' with an empty name and False.
            Dim bSuccess As Boolean = DialogHelper.WriteLicenseLog(GetMessageString(155480), processName, True)
            bLogOpen = True

            Dim outputFC As IFeatureClass
            ' PolygonToShape receives the input class, the output path, a message-string argument,
            ' the numeric field name and the flag; a Nothing result is treated as failure.
            outputFC = FeatureClassBuilder2.PolygonToShape(pFClass, inputPath, GetMessageString(54199), inAttrName, inConstant)

            If (outputFC Is Nothing) Then
                ' On failure the error joins a message prefix, the tool's display name and the
                ' generic failure text, then a failure entry and the closing entry are written.
                message.AddError(2, (GetMessageString(153836) + processName + strErrorMsg))
                bSuccess = DialogHelper.WriteLicenseLog(GetMessageString(54021), processName, True)
                bSuccess = DialogHelper.WriteLicenseLog(GetMessageString(54036), String.Empty, False)
                Return
            End If

            ' On success a success entry is written before the same closing entry.
            bSuccess = DialogHelper.WriteLicenseLog(GetMessageString(54127), processName, True)
            bSuccess = DialogHelper.WriteLicenseLog(GetMessageString(54036), String.Empty, False)

        Catch
            ' Any exception adds one error with Err.Description; the closing log entry is written
            ' only if the start entry was.
            message.AddError(2, (GetMessageString(163950) + Err.Description))
            If bLogOpen Then DialogHelper.WriteLicenseLog(GetMessageString(54036), String.Empty, False)
        End Try
    End Sub
End Class

End Namespace
