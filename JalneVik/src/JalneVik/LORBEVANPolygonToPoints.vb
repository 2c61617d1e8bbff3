' Turns the polygons of an input feature layer into a point feature class. ParameterInfo defines
' six parameters: the polygon layer, the output feature class, a text option chosen from five
' coded values, and three optional booleans for Z, M and single parts. Validate runs the
' framework's internal checks against those definitions and packs a derived point schema into the
' output parameter. Execute reads the same six values, passes the licensing checks, replaces an
' existing output only when overwriting is allowed, and calls one of two builders depending on the
' option. All three methods address parameters by position 0 to 5, so any reordering must be made
' in each of them.
Imports System.Text
Imports System.Runtime.InteropServices

' ArcGIS References
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports App

Namespace JalneVik

    ''' <summary>
    ''' Implements IGPFunction so the geoprocessing framework can describe, validate and run the
    ''' tool, and IGPToolBackground so the framework can ask whether it may run in the background.
    ''' </summary>
    Public Class LORBEVANPolygonToPoints
        Implements IGPFunction, IGPToolBackground

        ''' <summary>
        ''' Scratch holder reused for each unpacked parameter value in both Validate and Execute; it
        ''' is overwritten at every step, so its content is only meaningful right after it is
        ''' assigned.
        ''' </summary>
        Private m_inValue As IGPValue
        ''' <summary>
        ''' Parameter definitions cached on the first Validate call; Validate loops over its Count
        ''' and reads paramvalues at the same positions, so both arrays must have the same length.
        ''' </summary>
        Private m_paramInfo As IArray
        ''' <summary>
        ''' One utility instance shared by every method for unpacking, packing, existence checks,
        ''' decoding and deletion of values.
        ''' </summary>
        Private m_GPUtilities As IGPUtilities = New GPUtilitiesClass
        ''' <summary>
        ''' Option text read from parameter 2 during Validate, where it decides whether three extra
        ''' fields go into the output schema; Execute reads the option again into its own local
        ''' variable.
        ''' </summary>
        Private m_RelOperator As String = String.Empty

        ''' <summary>
        ''' The answer comes from NativeMethods on each read; the setter discards the value, so
        ''' nothing the framework assigns is kept.
        ''' </summary>
        Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                Return NativeMethods.CanBackgroundProcess()
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Public ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
            Get
                ' Display texts are resolved from resources by numeric ID rather than held in
                ' literals.
                Return ResourceLoader.GetString(12824)
            End Get
        End Property


        Public ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
            Get
                Return CType(NameFactory.GetFunctionName(16), IName)
            End Get
        End Property

        Public ReadOnly Property HelpContext As Integer Implements IGPFunction.HelpContext
            Get
                ' Fixed help topic ID for the file named by HelpFile.
                Return 1026
            End Get
        End Property

        Public ReadOnly Property HelpFile As String Implements IGPFunction.HelpFile
            Get
                ' The install directory and the resource text are joined by plain concatenation,
                ' so any path separator has to come from the resource text.
                Return AppServices.ApplicationInstance.Info.DirectoryPath + ResourceLoader.GetString(127195)
            End Get
        End Property

        Public ReadOnly Property MetadataFile As String Implements IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(162589)
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IGPFunction.Name
            Get
                Return ResourceLoader.GetString(2579)
            End Get
        End Property


        Public ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
            Get
                ' No custom dialog class is supplied.
                Return Nothing
            End Get
        End Property


        Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            ' No custom renderer is supplied for any parameter.
            Return Nothing
        End Function

        Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Licensing is decided entirely by KeyTable.
            Return KeyTable.LicenseState()
        End Function

        ''' <summary>
        ''' A new array is built on every read, and the order of the Add calls fixes the indices
        ''' used by Validate and Execute; any exception returns Nothing instead of a partial array.
        ''' </summary>
        Public ReadOnly Property ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
            Get
                Dim uid As UID = New UIDClass
                Try
                    Dim [paramArray] As IArray = New ArrayClass

                    'Input Features [0]
                    Dim param As IGPParameterEdit = New GPParameterClass
                    Dim domain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                    ' The only geometry type added to the domain is polygon, so other layer types
                    ' fail the framework's internal validation.
                    domain.AddType(esriGeometryType.esriGeometryPolygon)
                    param.DataType = New GPFeatureLayerTypeClass
                    param.Domain = domain
                    param.Value = New GPFeatureLayerClass
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    param.DisplayName = ResourceLoader.GetString(153949)
                    param.Name = ResourceLoader.GetString(153976)
                    param.Enabled = True
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    [paramArray].Add(param)


                    'Output Feature Class [1]
                    param = New GPParameterClass
                    param.DataType = New DEFeatureClassTypeClass
                    ' Starts as an empty feature class element; Validate later packs a derived
                    ' point schema into this parameter.
                    param.Value = New DEFeatureClassClass
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    param.DisplayName = ResourceLoader.GetString(154003)
                    param.Enabled = True
                    param.Name = ResourceLoader.GetString(154044)
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    [paramArray].Add(param)

                    'List Option [2]
                    param = New GPParameterClass
                    param.DataType = New GPStringTypeClass
                    param.Value = New GPStringClass
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    param.DisplayName = ResourceLoader.GetString(162638)
                    param.Enabled = True
                    param.Name = ResourceLoader.GetString(162667)
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' Each of the five entries uses the same resource string as code and name, so
                    ' GetAsText returns that string, which later code compares with resources
                    ' 54356 and 54386.
                    Dim codedDomain As IGPCodedValueDomain = New GPCodedValueDomainClass
                    codedDomain.AddStringCode(ResourceLoader.GetString(54356), ResourceLoader.GetString(54356))
                    codedDomain.AddStringCode(ResourceLoader.GetString(9158), ResourceLoader.GetString(9158))
                    codedDomain.AddStringCode(ResourceLoader.GetString(9147), ResourceLoader.GetString(9147))
                    codedDomain.AddStringCode(ResourceLoader.GetString(54369), ResourceLoader.GetString(54369))
                    codedDomain.AddStringCode(ResourceLoader.GetString(54386), ResourceLoader.GetString(54386))
                    param.Domain = CType(codedDomain, IGPDomain)
                    [paramArray].Add(param)

                    'add Z values? [3]
                    param = New GPParameterClass
                    param.DataType = New GPBooleanTypeClass
                    param.Value = New GPBooleanClass
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    param.DisplayName = ResourceLoader.GetString(162696)
                    param.Enabled = True
                    param.Name = ResourceLoader.GetString(162731)
                    ' Z, M and single parts are optional, unlike the first three parameters.
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    [paramArray].Add(param)

                    'add M value? [4]
                    param = New GPParameterClass
                    param.DataType = New GPBooleanTypeClass
                    param.Value = New GPBooleanClass
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    param.DisplayName = ResourceLoader.GetString(162766)
                    param.Enabled = True
                    param.Name = ResourceLoader.GetString(162853)
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    [paramArray].Add(param)

                    'Make Single parts? [5]
                    param = New GPParameterClass
                    param.DataType = New GPBooleanTypeClass
                    param.Value = New GPBooleanClass
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    param.DisplayName = ResourceLoader.GetString(161237)
                    param.Enabled = True
                    param.Name = ResourceLoader.GetString(161258)
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    [paramArray].Add(param)


                    Return [paramArray]
                Catch
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Relies on InternalValidate for the standard per-parameter messages, then for the output
        ''' parameter builds the point schema: it copies the input fields, drops shape-derived
        ''' fields according to the output workspace kind, adds the tool's result fields, sets Z, M
        ''' and point geometry, and packs the result back so later tools see it.
        ''' </summary>
        Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
            Dim FeatClass As IFeatureClass = Nothing
            Dim m_Messages As IGPMessages = New GPMessagesClass
            Try
                NativeMethods.DisableStandAlone()
                ' The definitions are built once and reused by later validations.
                If m_paramInfo Is Nothing Then
                    m_paramInfo = Me.ParameterInfo
                End If
                ' The returned messages are indexed by parameter position, which is why the
                ' ReplaceError calls below pass the loop index j.
                m_Messages = m_GPUtilities.InternalValidate(m_paramInfo, paramvalues, updateValues, True, envMgr)

                ' The Z and M flags are read before the loop because they are needed while index 1
                ' is handled; if either value is not a boolean the cast throws and the catch
                ' reports one generic error.
                Dim suWaterParameter As IGPParameter = paramvalues.Element(3)
                Dim waterOutput As IGPValue = m_GPUtilities.UnpackGPValue(suWaterParameter)
                Dim waterVal As IGPBoolean = CType(waterOutput, IGPBoolean)
                Dim myID As Boolean = waterVal.Value
                Dim suMParameter As IGPParameter = paramvalues.Element(4)
                Dim myM As Boolean = CType(m_GPUtilities.UnpackGPValue(suMParameter), IGPBoolean).Value
                ' The value is kept as text because the coded domain uses the same string as both
                ' code and name. It is read before the loop, because index 1 needs it.
                m_RelOperator = m_GPUtilities.UnpackGPValue(paramvalues.Element(2)).GetAsText()
                ' Only indices 0 and 1 do any work; any parameter with an empty value is skipped
                ' entirely.
                For j As Integer = 0 To m_paramInfo.Count - 1
                    Dim paramCount As IGPParameter = m_paramInfo.Element(j)
                    Dim tmpstr As String = ""
                    Dim gpParam As IGPParameter = paramvalues.Element(j)
                    m_inValue = m_GPUtilities.UnpackGPValue(gpParam)
                    Dim gpMessage As IGPMessage = m_Messages.GetMessage(j)
                    If Not m_inValue.IsEmpty Then
                        If j = 0 Then 'Input Feature Layer
                            If (m_GPUtilities.Exists(m_inValue)) Then
                                tmpstr = m_inValue.GetAsText()
                                ' An input path containing the resource-53818 text is normalized
                                ' through PathNormalizer.
                                If tmpstr.Contains(ResourceLoader.GetString(53818)) Then
                                    tmpstr = PathNormalizer.GetPath(tmpstr)
                                End If
                            End If
                        ElseIf j = 1 Then
                            Dim outputFCstr As String = m_inValue.GetAsText()
                            ' The output path gets the same normalization, so the workspace kind
                            ' below is derived from a plain path.
                            If outputFCstr.Contains(ResourceLoader.GetString(53818)) = True Then
                                outputFCstr = PathNormalizer.GetPath(outputFCstr)
                            End If
                            ' The workspace path is compared with three resource strings to pick
                            ' how shape fields are removed; an empty result leaves the output
                            ' parameter as it is.
                            Dim checkPath As String = FieldHelper.GetWSPathFromPath(outputFCstr)
                            If checkPath <> String.Empty Then
                                'first get fields from construction fc
                                Dim suFcVar As IGPParameter = paramvalues.Element(0)
                                ' The schema is derived from the input layer (index 0), not from
                                ' the output value.
                                Dim suClassValue As IGPValue = m_GPUtilities.UnpackGPValue(suFcVar)
                                Dim suTable As IDETable = m_GPUtilities.DecodeDETable(suClassValue)
                                ' If the input cannot be decoded as a table, the messages gathered
                                ' so far are returned and the later parameters are not visited.
                                If suTable Is Nothing Then Return m_Messages
                                Dim suFClass As IDEFeatureClass = CType(suTable, IDEFeatureClass)
                                Dim suFields As IFieldsEdit = CType(suTable.Fields, IFieldsEdit)
                                Dim suclone As IClone = CType(suFields, IClone)
                                ' Fields are cloned so that removing and adding fields never
                                ' changes the input's own schema.
                                Dim suOpFields As IFieldsEdit = CType(suclone.Clone, IFieldsEdit)

                                'remove Shape Length and Area fields
                                Dim suTmpFields As IFields = Nothing
                                ' The first workspace kind uses RemoveShapeFldsFromFldsColl, the
                                ' other two use RemoveAreaLengthShapeFldsFromFldsColl, and any
                                ' other kind puts an error on the output parameter.
                                If checkPath = ResourceLoader.GetString(62093) Then
                                    suTmpFields = FieldHelper.RemoveShapeFldsFromFldsColl(CType(suOpFields, IFields), Nothing)
                                ElseIf checkPath = ResourceLoader.GetString(66182) Or checkPath = ResourceLoader.GetString(62112) Then
                                    Dim goodFC As Boolean = True
                                    ' IsSameFileGdbFC returns a flag and sets goodFC by reference;
                                    ' an error is raised only when the flag is True and goodFC is
                                    ' False, and in every other case the fields are still cleaned.
                                    Dim IsCancelled As Boolean = FieldHelper.IsSameFileGdbFC(outputFCstr, goodFC)
                                    If IsCancelled Then
                                        If goodFC = False Then
                                            ' Severity 2 replaces the output parameter's message
                                            ' with an error; Exit For ends the loop, which only
                                            ' skips indices that do no work anyway.
                                            m_Messages.ReplaceError(j, 2, paramCount.DisplayName + ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    suTmpFields = FieldHelper.RemoveAreaLengthShapeFldsFromFldsColl(CType(suOpFields, IFields))
                                Else
                                    m_Messages.ReplaceError(j, 2, paramCount.DisplayName + ResourceLoader.GetString(155366))
                                    Exit For
                                End If
                                ' When the helper returns Nothing, the unmodified clone is kept.
                                If suTmpFields Is Nothing = False Then
                                    suOpFields = CType(suTmpFields, IFieldsEdit)
                                End If

                                ' FindField returns -1 for a missing name, so each field is added
                                ' only when absent and repeated validations never add it twice.
                                Dim fldIndex As Long = suOpFields.FindField(ResourceLoader.GetString(8131))
                                If fldIndex = -1 Then
                                    Dim myfield As IFieldEdit = New Field
                                    myfield.Name = ResourceLoader.GetString(8131)
                                    ' These first three result fields are added for every option:
                                    ' two doubles and one integer.
                                    myfield.Type() = esriFieldType.esriFieldTypeDouble
                                    suOpFields.AddField(myfield)
                                End If

                                fldIndex = suOpFields.FindField(ResourceLoader.GetString(8140))
                                If fldIndex = -1 Then
                                    Dim myfield As IFieldEdit = New Field
                                    myfield.Name = ResourceLoader.GetString(8140)
                                    myfield.Type() = esriFieldType.esriFieldTypeDouble
                                    suOpFields.AddField(myfield)
                                End If

                                fldIndex = suOpFields.FindField(ResourceLoader.GetString(64580))
                                If fldIndex = -1 Then
                                    Dim myfield As IFieldEdit = New Field
                                    myfield.Name = ResourceLoader.GetString(64580)
                                    myfield.Type() = esriFieldType.esriFieldTypeInteger
                                    suOpFields.AddField(myfield)
                                End If

                                ' Only the first coded option adds three more fields, one double
                                ' and two integers; for an input with none of these names, that
                                ' option gains six fields and every other option gains three.
                                If m_RelOperator = ResourceLoader.GetString(54356) Then
                                    fldIndex = suOpFields.FindField(ResourceLoader.GetString(83660))
                                    If fldIndex = -1 Then
                                        Dim myfield As IFieldEdit = New Field
                                        myfield.Name = ResourceLoader.GetString(83660)
                                        myfield.Type() = esriFieldType.esriFieldTypeDouble
                                        suOpFields.AddField(myfield)
                                    End If
                                    fldIndex = suOpFields.FindField(ResourceLoader.GetString(83677))
                                    If fldIndex = -1 Then
                                        Dim myfield As IFieldEdit = New Field
                                        myfield.Name = ResourceLoader.GetString(83677)
                                        myfield.Type() = esriFieldType.esriFieldTypeInteger
                                        suOpFields.AddField(myfield)
                                    End If
                                    fldIndex = suOpFields.FindField(ResourceLoader.GetString(84423))
                                    If fldIndex = -1 Then
                                        Dim myfield As IFieldEdit = New Field
                                        myfield.Name = ResourceLoader.GetString(84423)
                                        myfield.Type() = esriFieldType.esriFieldTypeInteger
                                        suOpFields.AddField(myfield)
                                    End If
                                End If

                                'Repackage 
                                suClone = CType(m_inValue, IClone)
                                ' The output value is cloned, so the schema is built on a new
                                ' object rather than on the parameter's current value.
                                Dim suFLayerClassValue As IGPValue = CType(suClone.Clone, IGPValue)
                                Dim suOutFClass As IDEFeatureClass = CType(suFLayerClassValue, IDEFeatureClass)
                                ' Z is cleared only when the input has Z and the Z flag is off; if
                                ' the input has no Z, the cloned output keeps its own setting, and
                                ' the same rule holds for M below.
                                If suFClass.HasZ Then
                                    If myID = False Then
                                        suOutFClass.HasZ = False
                                    End If
                                End If
                                If suFClass.HasM Then
                                    If myM = False Then
                                        suOutFClass.HasM = False
                                    End If
                                End If
                                ' The output is always point geometry, whatever the input
                                ' polygons.
                                suOutFClass.ShapeType = esriGeometryType.esriGeometryPoint
                                suTable = CType(suOutFClass, IDETable)
                                ' The cleaned and extended field set becomes the schema of the
                                ' output element.
                                suTable.Fields = CType(suOpFields, IFields)
                                suFLayerClassValue = CType(suTable, IGPValue)

                                'Now Pack
                                m_GPUtilities.PackGPValue(suFLayerClassValue, gpParam)
                            End If
                        ElseIf j = 2 Then
                            'read before the loop
                        ElseIf j = 3 Then
                            'ignore - BooleanType
                        ElseIf j = 4 Then
                            'ignore - BooleanType
                        ElseIf j = 5 Then
                            'ignore - BooleanType
                        End If
                    End If
                Next j
                Return m_Messages
            Catch ex As Exception
                ' If the exception comes after InternalValidate, this error is added to the
                ' messages already gathered; otherwise it is the only message returned.
                m_Messages.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
                Return m_Messages
            End Try
        End Function


        ''' <summary>
        ''' Reads the six parameters in the order that ParameterInfo defines, passes two gate
        ''' checks, clears an existing output if allowed, writes log entries around the work and
        ''' reports a failed build as an error.
        ''' </summary>
        Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
            Dim FeatClass As IFeatureClass = Nothing
            Dim m_Option As String = String.Empty
            Dim bLogOpen As Boolean = False
            Try
                ' A local m_paramInfo holds the runtime values; the field keeps the parameter
                ' definitions.
                Dim m_paramInfo As IArray = paramvalues
                Dim gpParam As IGPParameter
                'Input Layer
                gpParam = m_paramInfo.Element(0)
                ' A value held in an IGPVariable is unpacked to the underlying value; a plain
                ' value is used as it stands, and the same pattern repeats for each parameter.
                m_inValue = gpParam.Value
                Dim tmpstr As String
                If TypeOf m_inValue Is IGPVariable Then
                    m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
                End If

                Dim queryFilter As IQueryFilter = Nothing
                ' DecodeFeatureLayer fills FeatClass by reference, and that class is what both
                ' builders read.
                m_GPUtilities.DecodeFeatureLayer(m_inValue, FeatClass, queryFilter)

                'output Fc
                gpParam = m_paramInfo.Element(1)
                m_inValue = gpParam.Value
                If TypeOf m_inValue Is IGPVariable Then
                    m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
                End If
                ' The output path text is both the builders' target and the prefix of the messages
                ' about the output.
                tmpstr = m_inValue.GetAsText
                Dim gpEnvManager As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
                ' An existing output is deleted only when the overwrite setting is on, and a
                ' warning is logged first. The deletion waits until the checks below have passed.
                Dim pOutVal As IGPValue = Nothing
                If m_GPUtilities.Exists(m_inValue) Then
                    ' Without the overwrite setting, an existing output stops the tool with an
                    ' error before anything else is read.
                    If gpEnvManager.OverwriteOutput Then
                        pOutVal = m_inValue
                    Else
                        message.AddError(2, tmpstr + ResourceLoader.GetString(153605))
                        Exit Sub
                    End If
                End If

                'List Option
                gpParam = m_paramInfo.Element(2)
                m_inValue = gpParam.Value
                If TypeOf m_inValue Is IGPVariable Then
                    m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
                End If
                ' This option text decides which builder runs below.
                m_Option = m_inValue.GetAsText

                'Add Z Value
                gpParam = m_paramInfo.Element(3)
                m_inValue = gpParam.Value
                If TypeOf m_inValue Is IGPVariable Then
                    m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
                End If
                ' The cast throws if the value is not a boolean, which the catch turns into an
                ' error message.
                Dim suBool As IGPBoolean = CType(m_inValue, IGPBoolean)
                Dim pZValues As Boolean = suBool.Value

                'Add M Value
                gpParam = m_paramInfo.Element(4)
                m_inValue = gpParam.Value
                If TypeOf m_inValue Is IGPVariable Then
                    m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
                End If
                suBool = CType(m_inValue, IGPBoolean)
                Dim pMValues As Boolean = suBool.Value

                'Make Single Parts
                gpParam = m_paramInfo.Element(5)
                m_inValue = gpParam.Value
                If TypeOf m_inValue Is IGPVariable Then
                    m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
                End If
                suBool = CType(m_inValue, IGPBoolean)
                Dim pSingleParts As Boolean = suBool.Value

                ' Both gate checks show a message and return without adding a geoprocessing error,
                ' and without touching an existing output.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If
                If KeyTable.SetLicense(KeyTable.UsingLicense()) = False Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                If pOutVal IsNot Nothing Then
                    ' The warning names the output path before the existing data is deleted.
                    message.AddWarning(tmpstr + ResourceLoader.GetString(153542))
                    m_GPUtilities.Delete(pOutVal)
                End If

                Dim output As IFeatureClass
                Dim fclassName As String = ResourceLoader.GetString(162882)
                Dim inoption As String = ResourceLoader.GetString(54444)
                Dim optionName As String = ResourceLoader.GetString(162943)
                Dim toolName As String = DisplayName
                ' The flag is set right after the log is opened, so the catch writes a closing
                ' entry only when an opening entry exists.
                DialogHelper.WriteWizardLog(ResourceLoader.GetString(155480), toolName, True)
                bLogOpen = True
                ' The option equal to resource 54386 goes to LineRasterizer with a fixed 20000
                ' argument and ignores the Z, M and single-part flags; every other option goes to
                ' FeatureClassBuilder2 with the option text and all three flags.
                If m_Option = ResourceLoader.GetString(54386) Then
                    output = LineRasterizer.PolygonsToPoints(FeatClass, tmpstr, inoption, ResourceLoader.GetString(54481), 20000)
                Else
                    output = FeatureClassBuilder2.PolygonToPoints(FeatClass, tmpstr, m_Option, pZValues, ResourceLoader.GetString(54199), inoption, optionName, pMValues, pSingleParts)
                End If

                'set-value
                If output Is Nothing Then
                    ' A Nothing result counts as failure: an error naming the tool is added, a
                    ' failure entry is logged and the log is closed with the same entry used on
                    ' success.
                    message.AddError(2, ResourceLoader.GetString(153836) + toolName + fclassName)
                    DialogHelper.WriteWizardLog(ResourceLoader.GetString(54021), toolName, True)
                    DialogHelper.WriteWizardLog(ResourceLoader.GetString(54036), "", False)
                    Exit Sub
                Else
                    DialogHelper.WriteWizardLog(ResourceLoader.GetString(54127), toolName, True)
                    DialogHelper.WriteWizardLog(ResourceLoader.GetString(54036), "", False)
                End If
            Catch ex As Exception
                ' Err.Description supplies the text of the caught exception; the log is closed
                ' only if it was opened earlier in this run.
                message.AddError(2, ResourceLoader.GetString(162972) + Err.Description)
                If bLogOpen Then DialogHelper.WriteWizardLog(ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub

    End Class

End Namespace
