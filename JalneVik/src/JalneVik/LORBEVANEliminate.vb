' Exposes a polygon elimination operation as a geoprocessing tool. ParameterInfo defines seven
' parameters, and their positions (input layer, output class, method, merge type, selection
' expression, threshold, field) are the indexes that Validate and Execute read by number. Validate
' checks values as they are edited and derives the output schema from the input layer's fields,
' based on the output workspace type. Execute unpacks each parameter in order and stops with an
' error on invalid combinations. It deletes an existing output only after its checks pass, then
' hands everything to PolygonGeneralizer.Eliminate while a progress display is shown. Both methods
' overwrite the shared m_Value and use the same m_GPUtil.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
''' <summary>
''' The geoprocessing framework calls ParameterInfo, Validate and Execute through IGPFunction, and
''' IGPToolBackground adds the background-run flag.
''' </summary>
Public Class LORBEVANEliminate
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch holder for the parameter value being examined. Validate and Execute each overwrite
    ''' it once per parameter, so it carries no meaning between calls.
    ''' </summary>
    Private m_Value As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo only while it is Nothing. Execute reads the run's
    ''' parameter values from its own local array.
    ''' </summary>
    Private m_pInArray As IArray = Nothing
    ''' <summary>
    ''' This single GPUtilities instance handles unpacking, existence checks, schema packing and
    ''' deletion in both Validate and Execute.
    ''' </summary>
    Private m_GPUtil As ESRI.ArcGIS.Geoprocessing.GPUtilities = New GPUtilities()

    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' Each read asks NativeMethods again, and the empty setter discards any assigned
            ' value.
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ' Function name used in Model
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(20196)
        End Get
    End Property

    ' The fully qualified function name used in ArcCatalog.
    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(47), IName)
        End Get
    End Property

    ' The help page for this function; displayed in the ArcCatalog and Dialog help window.
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1045
        End Get
    End Property

    ' HelpFile name to display for the function
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is formed by appending a resource string directly to the application
            ' directory path, with no separator added here.
            Return AppServices.ApplicationInstance.Info.DirectoryPath + ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(182977)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3557)
        End Get
    End Property

    ' UID of a custom dialog for the function. If no custom dialog
    ' nothing should be returned
    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No parameter supplies a custom renderer.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is decided by KeyTable here, and Execute checks the license level again before
        ' it writes any output.
        Return KeyTable.IsLicensed()
    End Function

    ' The parameters of the function
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' This UID is set once from a resource string and attached only to the Field
            ' parameter, giving it a custom control.
            Dim pControlCLSID As UID = New UID
            ' Any exception while building the list makes the property return Nothing rather than
            ' a partial array, and Validate caches whatever is returned.
            Try
                pControlCLSID.Value = ResourceLoader.GetString(152444)
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim parameterEdit As IGPParameterEdit

                ' Input polygon layer
                parameterEdit = New GPParameter
                Dim featureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' The domain accepts only polygon feature layers as input.
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                parameterEdit.DataType = New GPFeatureLayerType
                parameterEdit.Domain = featureClassDomain
                parameterEdit.Value = New GPFeatureLayer
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(153949)
                ' This parameter name is also used by the expression and field parameters as their
                ' dependency, so all three references must stay the same.
                parameterEdit.Name = ResourceLoader.GetString(153976)
                parameterEdit.Enabled = True
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameterEdit)

                ' Output feature class
                parameterEdit = New GPParameter
                ' The output is declared as a DEFeatureClass, and Validate later replaces its
                ' value with one that carries the derived schema.
                parameterEdit.DataType = New DEFeatureClassType
                parameterEdit.Value = New DEFeatureClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameterEdit.DisplayName = ResourceLoader.GetString(154003)
                parameterEdit.Name = ResourceLoader.GetString(154044)
                parameterEdit.Enabled = True
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameterEdit)

                ' Method
                parameterEdit = New GPParameter
                parameterEdit.DataType = New GPStringType
                parameterEdit.Value = New GPString
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(183014)
                parameterEdit.Enabled = True
                parameterEdit.Name = ResourceLoader.GetString(183047)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim codedDomain As IGPCodedValueDomain = New GPCodedValueDomain
                ' Each code uses the same string as its name and value, so GetAsText returns the
                ' exact string that Validate and Execute compare against resource 58242. Choosing
                ' that first code changes how the expression and threshold are checked.
                codedDomain.AddStringCode(ResourceLoader.GetString(58242), ResourceLoader.GetString(58242))
                codedDomain.AddStringCode(ResourceLoader.GetString(58255), ResourceLoader.GetString(58255))
                codedDomain.AddStringCode(ResourceLoader.GetString(58274), ResourceLoader.GetString(58274))
                parameterEdit.Domain = codedDomain
                parameters.Add(parameterEdit)

                ' Merge type
                parameterEdit = New GPParameter
                parameterEdit.DataType = New GPStringType
                parameterEdit.Value = New GPString
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(183080)
                parameterEdit.Enabled = True
                parameterEdit.Name = ResourceLoader.GetString(183117)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                codedDomain = New GPCodedValueDomain
                ' Execute passes this merge type on as sMethod. When the fifth code (58424) is
                ' chosen, Execute requires the field parameter to name an existing input field.
                codedDomain.AddStringCode(ResourceLoader.GetString(58364), ResourceLoader.GetString(58364))
                codedDomain.AddStringCode(ResourceLoader.GetString(58381), ResourceLoader.GetString(58381))
                codedDomain.AddStringCode(ResourceLoader.GetString(58394), ResourceLoader.GetString(58394))
                codedDomain.AddStringCode(ResourceLoader.GetString(58409), ResourceLoader.GetString(58409))
                codedDomain.AddStringCode(ResourceLoader.GetString(58424), ResourceLoader.GetString(58424))
                parameterEdit.Domain = codedDomain
                parameters.Add(parameterEdit)

                ' Selection expression
                parameterEdit = New GPParameter
                parameterEdit.DataType = New GPSQLExpressionType
                parameterEdit.Value = New GPString
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(177474)
                parameterEdit.Enabled = True
                ' The dependency on the input parameter lets the SQL expression builder offer the
                ' input layer's fields.
                parameterEdit.AddDependency(ResourceLoader.GetString(153976))
                parameterEdit.Name = ResourceLoader.GetString(183154)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(parameterEdit)

                ' Threshold
                parameterEdit = New GPParameter
                parameterEdit.DataType = New GPDoubleType
                parameterEdit.Value = New GPDouble
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(183183)
                parameterEdit.Enabled = True
                parameterEdit.Name = ResourceLoader.GetString(183315)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim numericDomain As IGPNumericDomain = New GPNumericDomain
                ' The threshold may be left empty. When it is set, it must lie from 0 to 1 with
                ' both ends included, so 0.25 passes and 1.5 fails domain validation.
                numericDomain.AllowEmpty = True
                numericDomain.LowLimit = 0.0
                numericDomain.LowLimitInclusive = True
                numericDomain.SetHighLimit(True, 1.0)
                parameterEdit.Domain = numericDomain
                parameters.Add(parameterEdit)

                ' Field
                parameterEdit = New GPParameter
                parameterEdit.DataType = New FieldType
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                ' Only numeric and text fields of the input layer can be picked here, because the
                ' dependency set below ties the choices to that layer.
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                parameterEdit.Domain = fieldDomain
                parameterEdit.Value = New Field
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(183370)
                parameterEdit.Enabled = True
                parameterEdit.AddDependency(ResourceLoader.GetString(153976))
                parameterEdit.Name = ResourceLoader.GetString(183391)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterEdit.ControlCLSID = pControlCLSID
                parameters.Add(parameterEdit)

                ' The order of the Add calls fixes the indexes 0 to 6 that the rest of the class
                ' uses.
                Return parameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ' Enables validation for the function
    Private Overloads Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim layer As IFeatureClass = Nothing
        Dim messages As IGPMessages = New GPMessages()
        Dim Resmethod As String = String.Empty

        Try

            ' Native initialization runs on every validation pass, before any checks.
            NativeMethods.Initialize()

            ' ParameterInfo is built once per instance and then reused as the reference list for
            ' InternalValidate.
            If m_pInArray Is Nothing Then
                m_pInArray = Me.IGPFunction_ParameterInfo
            End If
            ' InternalValidate returns one message per parameter in the same order as the
            ' parameters, so later code addresses messages by the loop index i.
            messages = m_GPUtil.InternalValidate(m_pInArray, paramvalues, updateValues, _
                True, envMgr)
            Dim i As Integer
            Dim value As ESRI.ArcGIS.Geoprocessing.IGPParameter
            Dim paramvar As ESRI.ArcGIS.Geoprocessing.IGPParameter
            ' The loop runs in ascending index order, so Resmethod is set from index 2 before
            ' indexes 4 and 5 are checked.
            For i = 0 To m_pInArray.Count - 1
                value = m_pInArray.Element(i)
                paramvar = paramvalues.Element(i)
                m_Value = m_GPUtil.UnpackGPValue(paramvar)

                Dim valueMessage As IGPMessage = messages.GetMessage(i)

                ' Values that are not empty take this branch, and the Else below handles empty
                ' values.
                If Not m_Value.IsEmpty Then
                    If (i = 0) Then
                        If m_GPUtil.Exists(m_Value) Then
                            Dim tInPath As String = m_Value.GetAsText

                            If tInPath.Contains(ResourceLoader.GetString(53818)) Then
                                tInPath = PathNormalizer.Normalize(tInPath)
                            End If
                        End If
                    ElseIf (i = 1) Then
                        Dim tOutPath As String = m_Value.GetAsText
                        ' The output path is normalized when it contains the resource 53818
                        ' marker, before its workspace type is looked up.
                        If tOutPath.Contains(ResourceLoader.GetString(53818)) Then
                            tOutPath = PathNormalizer.Normalize(tOutPath)
                        End If
                        Dim tShpName As String = FieldHelper.GetWorkspaceType(tOutPath)
                        ' When FieldHelper returns an empty type, no output schema is derived and
                        ' the output value is left as it is.
                        If tShpName <> String.Empty Then
                            Dim inLayer As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                            Dim fvalue As IGPValue = m_GPUtil.UnpackGPValue(inLayer)

                            Dim pInDETable As IDETable
                            pInDETable = m_GPUtil.DecodeDETable(fvalue)

                            ' If the input cannot be decoded as a table, validation ends here and
                            ' returns the messages gathered so far, without checking the remaining
                            ' parameters.
                            If pInDETable Is Nothing Then
                                GoTo getout
                            End If
                            Dim pDEFeatureclass As IDEFeatureClass
                            pDEFeatureclass = pInDETable

                            Dim fieldsEdit As IFieldsEdit
                            fieldsEdit = pInDETable.Fields
                            Dim cloneobj As ESRI.ArcGIS.esriSystem.IClone
                            cloneobj = fieldsEdit
                            ' The input's fields are cloned so that the conversion and the added
                            ' field below do not change the input layer's own field set.
                            Dim pOutFieldsEdit As IFieldsEdit = cloneobj.Clone

                            Dim pInFields As IFields = Nothing
                            ' The workspace type selects the field conversion: one string uses the
                            ' shapefile rules, two others use the geodatabase rules, and any other
                            ' type puts an error on the output parameter.
                            Select Case tShpName
                                Case ResourceLoader.GetString(62093)
                                    pInFields = FieldHelper.ConvertShapefileFields(pOutFieldsEdit, Nothing)
                                Case ResourceLoader.GetString(66182), ResourceLoader.GetString(62112)
                                    Dim boo As Boolean
                                    boo = True
                                    ' An error is raised only when CheckGeodatabase returns True
                                    ' and also sets boo to False. Any other result falls through
                                    ' to the geodatabase conversion.
                                    If FieldHelper.CheckGeodatabase(tOutPath, boo) Then
                                        If Not boo Then
                                            messages.ReplaceError(i, 2, value.DisplayName + ResourceLoader.GetString(155214))
                                            GoTo getout
                                        End If

                                    End If
                                    pInFields = FieldHelper.ConvertGeodatabaseFields(pOutFieldsEdit)
                                Case Else
                                    messages.ReplaceError(i, 2, value.DisplayName + ResourceLoader.GetString(155366))
                                    GoTo getout
                            End Select

                            ' The converted fields replace the clone only when the conversion
                            ' returns something. Otherwise the unconverted clone is used.
                            If pInFields IsNot Nothing Then
                                pOutFieldsEdit = pInFields
                            End If

                            Dim FieldIdx As Long

                            FieldIdx = pOutFieldsEdit.FindField(ResourceLoader.GetString(183412))

                            ' FindField returns -1 when the field is absent, and in that case a
                            ' text field named by resource 183412 is added so the derived schema
                            ' includes it.
                            If FieldIdx = -1 Then
                                Dim fieldEdit As IFieldEdit
                                fieldEdit = New Field
                                fieldEdit.Name = ResourceLoader.GetString(183412)
                                fieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
                                pOutFieldsEdit.AddField(fieldEdit)
                            End If

                            cloneobj = m_Value
                            ' A clone of the output value is edited and packed back into paramvar,
                            ' so the framework sees a polygon output that carries the derived
                            ' fields.
                            Dim pTempClassOut As IGPValue = cloneobj.Clone()
                            Dim pTempDEFeatureClass As IDEFeatureClass
                            pTempDEFeatureClass = pTempClassOut
                            pTempDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            pInDETable = pTempDEFeatureClass
                            pInDETable.Fields = pOutFieldsEdit
                            pTempClassOut = pInDETable
                            m_GPUtil.PackGPValue(pTempClassOut, paramvar)
                        End If

                    ElseIf (i = 2) Then
                        ' The chosen method string is kept in Resmethod because it decides how
                        ' indexes 4 and 5 are checked below.
                        Resmethod = m_Value.GetAsText
                    ElseIf (i = 3) Then
                        Dim resamethod As String = m_Value.GetAsText
                    ElseIf (i = 4) Then
                    ElseIf (i = 5) Then
                    ElseIf (i = 6) Then
                    End If

                Else
                    ' An empty selection expression is an error only when the method is the first
                    ' code. All other methods accept an empty expression.
                    If (i = 4) Then
                        If (Resmethod = ResourceLoader.GetString(58242)) Then
                            Dim outrasttyep As String = m_Value.GetAsText
                            If (Len(outrasttyep) = 0) Then
                                messages.ReplaceError(i, 2, ResourceLoader.GetString(183429))
                            End If

                        End If

                    ElseIf (i = 5) Then
                        ' An empty threshold is an error for any method other than the first code.
                        ' If the method itself is empty, Resmethod stays String.Empty, which also
                        ' differs from the first code. An empty threshold is then flagged because
                        ' "" fails IsNumeric.
                        If (Not (Resmethod = ResourceLoader.GetString(58242))) Then
                            If (Not IsNumeric(m_Value.GetAsText)) Then
                                messages.ReplaceError(i, 2, ResourceLoader.GetString(183496))
                            End If
                        End If
                    End If
                End If
            Next

' Every early exit jumps here and returns the messages accumulated up to that point.
getout:
            Return messages

        Catch ex As Exception

            ' Any unexpected exception becomes a single error whose text wraps Err.Description
            ' between two resource strings.
            messages.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
            Return messages

        End Try
    End Function

    ' The meat of the function. Environment manager will be used in conjunction with the GPUtilities object.
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, _
    ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim layer As IFeatureClass = Nothing
        Dim bProgressShown As Boolean = False

        Try

            ' The parameters are read by position, matching the order defined in ParameterInfo.
            Dim m_pInArray As IArray = paramvalues

            Dim paramvar As ESRI.ArcGIS.Geoprocessing.IGPParameter = m_pInArray.Element(0)

            m_Value = paramvar.Value

            'in case of a variable
            If TypeOf m_Value Is IGPVariable Then
                ' Model variables are unwrapped so that GetAsText and the decoding calls see the
                ' underlying value. The same step repeats for each parameter below.
                m_Value = m_GPUtil.UnpackGPValue(m_Value)
            End If

            Dim queryFilter As IQueryFilter = Nothing
            ' The input layer is decoded into its feature class and a query filter, and the
            ' feature class is what Eliminate receives.
            m_GPUtil.DecodeFeatureLayer(m_Value, layer, queryFilter)

            paramvar = m_pInArray.Element(1)
            m_Value = paramvar.Value

            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtil.UnpackGPValue(m_Value)
            End If
            ' The output path text is both the name passed to Eliminate and the subject of the
            ' overwrite messages.
            Dim outShapeName As String = m_Value.GetAsText

            Dim gpSettings As IGeoProcessorSettings = envMgr

            ' An existing output is deleted only when overwriting is enabled, once the checks
            ' below have passed. Otherwise the run stops before anything is written.
            Dim pOutVal As IGPValue = Nothing
            If (m_GPUtil.Exists(m_Value)) Then
                If (gpSettings.OverwriteOutput) Then
                    pOutVal = m_Value
                Else
                    message.AddError(2, outShapeName + ResourceLoader.GetString(153605))
                    Return
                End If
            End If

            paramvar = m_pInArray.Element(2)
            m_Value = paramvar.Value

            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtil.UnpackGPValue(m_Value)

            End If
            ' Index 2 is the method parameter, the same value that Validate keeps in Resmethod.
            Dim Outputtype As String = m_Value.GetAsText

            paramvar = m_pInArray.Element(3)
            m_Value = paramvar.Value

            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtil.UnpackGPValue(m_Value)

            End If
            ' Index 3 is the merge type, and it is passed to Eliminate as sMethod.
            Dim sMethod As String = m_Value.GetAsText

            paramvar = m_pInArray.Element(4)

            m_Value = paramvar.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtil.UnpackGPValue(m_Value)

            End If
            Dim sExpression As String = m_Value.GetAsText

            paramvar = m_pInArray.Element(5)
            m_Value = paramvar.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtil.UnpackGPValue(m_Value)

            End If

            Dim dRatio As Double
            ' The threshold must be numeric only when the method is not the first code, and with
            ' the first code dRatio is 0 whatever was entered. For example, "0.3" with another
            ' method becomes 0.3, and the CType conversion uses the current culture.
            If (Not Outputtype = ResourceLoader.GetString(58242)) Then

                If (Not IsNumeric(m_Value.GetAsText)) Then
                    message.AddError(2, ResourceLoader.GetString(183496))
                    Return

                End If

                dRatio = CType(m_Value.GetAsText, Double)

            Else
                dRatio = 0
            End If
            paramvar = m_pInArray.Element(6)

            m_Value = paramvar.Value

            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtil.UnpackGPValue(m_Value)

            End If
            Dim sJoinField As String = m_Value.GetAsText

            ' With the fifth merge type the field must exist on the input, and FindField returns
            ' -1 for an absent or empty name, which stops the run.
            If (sMethod = ResourceLoader.GetString(58424)) Then
                If (layer.FindField(sJoinField) = -1) Then
                    message.AddError(2, ResourceLoader.GetString(183579))
                    Return

                End If

            End If

            ' When these table entries do not sum to 10, or when the license check below fails,
            ' the run shows a message box and returns without adding an error to message.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Dim outverver As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Return
            End If

            If Not KeyTable.ValidateLicense(KeyTable.GetLicenseLevel()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Return
            End If

            ' The existing output is deleted only at this point, after every check has passed, and
            ' a warning is added first.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outShapeName + ResourceLoader.GetString(153542))
                m_GPUtil.Delete(pOutVal)
            End If

            Dim outlayer As IFeatureClass
            Dim sMessageEnd As String = ResourceLoader.GetString(155425)
            Dim gwname As String = Me.IGPFunction_DisplayName
            Dim tstring As String = ResourceLoader.GetString(155480)

            Dim titled As Boolean = True

            DialogHelper.UpdateProgress(tstring, gwname, titled)
            ' bProgressShown records that the progress display is open, so the catch block closes
            ' it only in that case.
            bProgressShown = True

            ' Eliminate receives the input feature class, output path, method, threshold, merge
            ' type, expression and field, and a result of Nothing signals failure.
            outlayer = PolygonGeneralizer.Eliminate(layer, outShapeName, Outputtype, dRatio, sMethod, sExpression, sJoinField)

            If outlayer Is Nothing Then

                ' On failure an error is added, a final status is shown, and the progress display
                ' is closed with empty text before returning.
                message.AddError(2, ResourceLoader.GetString(153836) + gwname + sMessageEnd)

                tstring = ResourceLoader.GetString(54021)
                titled = True
                DialogHelper.UpdateProgress(tstring, gwname, titled)
                tstring = ""
                titled = False
                DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), tstring, False)

                Return
            End If

            ' On success a final status is shown, and then the progress display is closed.
            tstring = ResourceLoader.GetString(54127)
            titled = True
            DialogHelper.UpdateProgress(tstring, gwname, titled)
            DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)

        Catch ex As Exception
            ' The exception text is appended to a resource string as an error, and progress is
            ' closed only if it was opened.
            message.AddError(2, ResourceLoader.GetString(183700) + Err.Description)
            If bProgressShown Then DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
