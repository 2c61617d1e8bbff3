' Defines a geoprocessing tool that turns the features of a line, polygon or multipoint layer into
' a new polygon feature class. ParameterInfo declares three parameters in a fixed order: input
' layer, output feature class and an optional field-retention choice. Validate and Execute both
' read the parameters by those indexes. Validate caches the definitions and, once an output path
' is typed, derives the output schema so later tools can see it. Execute checks the output, maps
' the choice to a field list, passes the work to FeatureClassBuilder2.FeaturesToShapesOfKind, and
' shows a status dialog while it runs.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
Public Class LORBEVANFeaturesToRectangles
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute. In Validate's loop it holds whichever
    ''' parameter is being checked, so by the time index 1 is reached it holds the output value, not
    ''' the input.
    ''' </summary>
    Private m_Input_Features As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions, built on the first Validate call. Execute reads the
    ''' runtime values from a local array.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One GPUtilities instance serves every unpack, decode, existence check, pack and delete call
    ''' in both Validate and Execute.
    ''' </summary>
    Private m_gpUtilities As IGPUtilities = New GPUtilities

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' Display text, names and file paths all come from the resource loader by numeric key
            ' rather than from literals.
            Return App.ResourceLoader.ane(28466)
        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(App.NameFactory.GetFunctionName(76), IName)
        End Get
    End Property

    ''' <summary>
    ''' Assignments are ignored, so background support always comes from NativeMethods.CanRunInBackground().
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return App.NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1058
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return App.AppServices.ApplicationInstance.Info.DirectoryPath & App.ResourceLoader.ane(127195)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return App.ResourceLoader.ane(173536)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return App.ResourceLoader.ane(4621)
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing depends only on the KeyTable flag, so the tool reports itself unlicensed
        ' whenever that flag is False.
        Return App.KeyTable.ff
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' The parameters are added in a fixed order: 0 is the input, 1 is the output and 2 is
            ' the field choice. Validate and Execute read Element(0), (1) and (2) by position, so
            ' reordering here breaks both. Any exception returns Nothing instead of a partial
            ' array.
            Try
                'Create the parameters
                Dim [paramArray] As IArray = New ArrayClass
                Dim parameter As IGPParameterEdit
                Dim domain As IGPFeatureClassDomain

                '0 Input location layers (Feature Layer OR Feature Class)
                parameter = New GPParameterClass
                domain = New GPFeatureClassDomain
                ' Only polyline, polygon and multipoint classes are accepted, so point layers fail
                ' the domain check before Execute runs.
                domain.AddType(esriGeometryType.esriGeometryPolyline)
                domain.AddType(esriGeometryType.esriGeometryPolygon)
                domain.AddType(esriGeometryType.esriGeometryMultipoint)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = domain
                parameter.Value = New GPFeatureLayer

                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = App.ResourceLoader.ane(153949)
                parameter.Name = App.ResourceLoader.ane(153976)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(parameter)

                '1 Output feature class
                parameter = New GPParameterClass
                ' A DEFeatureClass value lets Validate later attach a derived schema (fields and
                ' shape type) to this output parameter.
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = App.ResourceLoader.ane(154003)
                parameter.Name = App.ResourceLoader.ane(154044)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(parameter)

                '2 Fields retained 11.9.5.0
                parameter = New GPParameterClass
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = App.ResourceLoader.ane(173611)
                parameter.Enabled = True
                parameter.Name = App.ResourceLoader.ane(173652)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                Dim pGPDomain1 As IGPCodedValueDomain
                pGPDomain1 = New GPCodedValueDomain
                ' Each code uses the same resource string as both its value and its label. Execute
                ' compares the chosen text against these three keys to pick a field list.
                pGPDomain1.AddStringCode(App.ResourceLoader.ane(55589), App.ResourceLoader.ane(55589))
                pGPDomain1.AddStringCode(App.ResourceLoader.ane(55620), App.ResourceLoader.ane(55620))
                pGPDomain1.AddStringCode(App.ResourceLoader.ane(55654), App.ResourceLoader.ane(55654))

                parameter.Domain = pGPDomain1
                [paramArray].Add(parameter)
                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, _
        ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim messages As IGPMessages = New GPMessages
        Dim pInputFC As IFeatureClass = Nothing
        Dim parameter As IGPParameter, gpValue As IGPParameter, listCount As Integer

        Try
            App.NativeMethods.hu()
            ' The definitions are built once and reused on later calls, so edits to ParameterInfo
            ' take effect only in a new tool instance.
            If m_paramvalues Is Nothing Then m_paramvalues = ParameterInfo

            'Call our utility Validate
            messages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            'Check the settings of parameters *after* our utility Validate
            For listCount = 0 To m_paramvalues.Count - 1
                parameter = m_paramvalues.Element(listCount)
                gpValue = paramvalues.Element(listCount) 'Don't use the update value, get the original
                m_Input_Features = m_gpUtilities.UnpackGPValue(gpValue)

                Dim pMessage As IGPMessage = messages.GetMessage(listCount)

                ' Parameters with no value are skipped, so no schema is derived until both the
                ' input and the output are filled in.
                If Not m_Input_Features.IsEmpty Then

                    If listCount = 0 Then
                        If m_gpUtilities.Exists(m_Input_Features) Then
                            Dim y As String = m_Input_Features.GetAsText
                            If y.Contains(App.ResourceLoader.ane(53818)) Then y = App.PathNormalizer.Normalize(y)
                        End If
                    ElseIf listCount = 1 Then 'OutFeature
                        Dim y As String = m_Input_Features.GetAsText
                        If y.Contains(App.ResourceLoader.ane(53818)) Then y = App.PathNormalizer.Normalize(y)
                        ' The workspace kind comes from the output path. An empty result, meaning
                        ' a path that cannot be classified yet, leaves the output parameter
                        ' unchanged.
                        Dim sDatatype As String = App.FieldHelper.GetWorkspaceType(y)
                        If Not sDatatype = String.Empty Then

                            ' The input schema is read again from parameter 0, because
                            ' m_Input_Features now holds the output value. If the input cannot be
                            ' decoded as a table, validation stops with the messages so far.
                            Dim pGPValue As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim pInFeatures As IGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
                            Dim pInDETable As IDETable = m_gpUtilities.DecodeDETable(pInFeatures)
                            Dim pInDEFeatureClass As IDEFeatureClass
                            If pInDETable Is Nothing Then Return messages Else pInDEFeatureClass = CType(pInDETable, IDEFeatureClass)

                            Dim pFields As IFieldsEdit = CType(pInDETable.Fields, IFieldsEdit)
                            ' The field set is cloned so that converting and adding fields below
                            ' never alters the input dataset's own field collection.
                            Dim outclone As IClone = CType(pFields, IClone)
                            Dim outFields As IFieldsEdit = CType(outclone.Clone, IFieldsEdit)


                            Dim pOutFC2 As IFields = Nothing
                            ' The first workspace kind passes the fields straight through ToShapefileFields. The
                            ' other two kinds are first checked with CheckOutputWorkspace and rejected when bReturn
                            ' comes back False. Any other kind is an error.
                            If sDatatype = App.ResourceLoader.ane(62093) Then
                                pOutFC2 = App.FieldHelper.ToShapefileFields(outFields, Nothing)
                            ElseIf sDatatype = App.ResourceLoader.ane(66182) Or sDatatype = App.ResourceLoader.ane(62112) Then
                                Dim bReturn As Boolean = True
                                ' The rejection happens only when CheckOutputWorkspace returns
                                ' True and sets bReturn to False. If it returns False, the fields
                                ' are still converted for a geodatabase.
                                If App.FieldHelper.CheckOutputWorkspace(y, bReturn) = True Then
                                    If bReturn = False Then
                                        messages.ReplaceError(listCount, 2, parameter.DisplayName & App.ResourceLoader.ane(155214))
                                        Return messages
                                    End If
                                End If
                                pOutFC2 = App.FieldHelper.ToGeodatabaseFields(outFields)

                            Else
                                messages.ReplaceError(listCount, 2, parameter.DisplayName & App.ResourceLoader.ane(155366))
                                Return messages
                            End If

                            ' If the conversion returns Nothing, the plain clone is kept as the
                            ' output field set.
                            If Not pOutFC2 Is Nothing Then
                                outFields = CType(pOutFC2, IFieldsEdit)
                            End If

                            ' Two double fields are added under fixed resource names unless a
                            ' field with that name already exists. This keeps the derived schema
                            ' from getting duplicate names when the input already carries them.
                            Dim outidx As Long = outFields.FindField(App.ResourceLoader.ane(82458))
                            If outidx = -1 Then
                                Dim fldv As IFieldEdit = New Field
                                fldv.Name = App.ResourceLoader.ane(82458)
                                fldv.Type = esriFieldType.esriFieldTypeDouble
                                outFields.AddField(fldv)
                            End If

                            outidx = outFields.FindField(App.ResourceLoader.ane(87578))
                            If outidx = -1 Then
                                Dim fldv As IFieldEdit = New Field
                                fldv.Name = App.ResourceLoader.ane(87578)
                                fldv.Type = esriFieldType.esriFieldTypeDouble
                                outFields.AddField(fldv)
                            End If

                            ' The clone is taken from the output value, not the input. Its shape
                            ' type is forced to polygon whatever the input geometry is, and it
                            ' takes the derived fields.
                            Dim outclone1 As IClone = CType(m_Input_Features, IClone)
                            Dim outinFeatures As IGPValue = CType(outclone1.Clone, IGPValue)

                            Dim pInterfeature As IDEFeatureClass = CType(outinFeatures, IDEFeatureClass)
                            pInterfeature.ShapeType = esriGeometryType.esriGeometryPolygon
                            pInDETable = CType(pInterfeature, IDETable)
                            pInDETable.Fields = outFields
                            outinFeatures = pInDETable
                            ' Writing the derived feature class back into the original parameter
                            ' value gives the output its schema before the tool runs.
                            m_gpUtilities.PackGPValue(outinFeatures, gpValue)
                        End If


                    ElseIf listCount = 2 Then ' Field retain 11.9.5.0

                    End If
                End If
            Next

            Return messages
        Catch exError As Exception
            ' Any exception turns into a single error that embeds Err.Description between two
            ' resource strings, so later parameters in the loop go unchecked.
            messages.AddError(2, App.ResourceLoader.ane(153516) & Err.Description & App.ResourceLoader.ane(153523))
            Return messages
        End Try

    End Function

    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim pInputFC As IFeatureClass = Nothing
        Dim pQFilter As IQueryFilter = Nothing
        Dim pGPParam As IGPParameter
        Dim pComparison As String
        Dim fields As String = App.ResourceLoader.ane(55550)
        Dim statusOpen As Boolean = False

        Try
            ' A local array holds the runtime values; the cached definitions from Validate stay.
            Dim m_paramvalues As IArray = paramvalues

            ' Get Input FC
            pGPParam = CType(m_paramvalues.Element(0), IGPParameter)
            ' Model variables are unpacked to their values. DecodeFeatureLayer then fills both the
            ' feature class and a query filter from the layer.
            m_Input_Features = pGPParam.Value
            If TypeOf m_Input_Features Is IGPVariable Then
                m_Input_Features = m_gpUtilities.UnpackGPValue(m_Input_Features)
            End If
            m_gpUtilities.DecodeFeatureLayer(m_Input_Features, pInputFC, pQFilter)

            'set output
            pGPParam = CType(m_paramvalues.Element(1), IGPParameter)
            Dim pOutputFC As IGPValue = pGPParam.Value
            If TypeOf pOutputFC Is IGPVariable Then
                pOutputFC = m_gpUtilities.UnpackGPValue(pOutputFC)
            End If
            Dim OutputFC_Str As String = pOutputFC.GetAsText

            ' The environment manager is cast to read the OverwriteOutput setting.
            Dim pGeoProcessor As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' delete FC if necessary
            Dim pOutVal As IGPValue = Nothing
            ' An existing output aborts the run unless overwrite is on. Even then it is only
            ' remembered here and deleted later, after the checks below pass, so a failed check
            ' leaves it in place.
            If m_gpUtilities.Exists(pOutputFC) Then
                If pGeoProcessor.OverwriteOutput Then
                    pOutVal = pOutputFC
                Else
                    message.AddError(2, OutputFC_Str & App.ResourceLoader.ane(153605))
                    Exit Sub
                End If
            End If

            'get selected fields 11.9.5.0
            pGPParam = CType(m_paramvalues.Element(2), IGPParameter)
            Dim pOutField As IGPValue = pGPParam.Value
            If TypeOf pOutField Is IGPVariable Then
                pOutField = m_gpUtilities.UnpackGPValue(pOutField)
            End If
            If pOutField.IsEmpty Then pComparison = App.ResourceLoader.ane(55589)
            pComparison = pOutField.GetAsText

            ' The chosen code picks one of three field strings. Any unmatched text falls back to
            ' the same string as the first code, which is also the starting value of fields.
            If pComparison = App.ResourceLoader.ane(55589) Then
                fields = App.ResourceLoader.ane(55550)
            ElseIf pComparison = App.ResourceLoader.ane(55620) Then
                fields = App.ResourceLoader.ane(55645)
            ElseIf pComparison = App.ResourceLoader.ane(55654) Then
                fields = App.ResourceLoader.ane(55671)
            Else
                fields = App.ResourceLoader.ane(55550)
            End If

            ' Execute stops, reporting through NativeMethods.ht, unless three lookup offsets
            ' combine to exactly 10 (the fifth counted twice) and KeyTable.gb accepts KeyTable.fd.
            If Not App.LookupTables.Offsets(5) * 2 + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10 Then
                App.NativeMethods.ht(App.ResourceLoader.ane(148))
                Exit Sub
            End If

            If Not (App.KeyTable.gb(App.KeyTable.fd)) Then
                App.NativeMethods.ht(App.ResourceLoader.ane(148))
                Exit Sub
            End If

            ' The overwrite deletion happens here with a warning, only after every earlier exit
            ' point has passed.
            If pOutVal IsNot Nothing Then
                message.AddWarning(OutputFC_Str & App.ResourceLoader.ane(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim sMessageEnd As String = App.ResourceLoader.ane(155425)
            Dim toolTitle As String = DisplayName

            ' From this point the status dialog is open. Every later exit path closes it by
            ' calling ShowMessage with the closing key, an empty title and False.
            Dim done As Boolean = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(155480), toolTitle, True)
            statusOpen = True

            ' The builder gets the input feature class, the output path as text, two fixed kind
            ' strings, the chosen field list and a zero value. A result of Nothing is treated as
            ' failure.
            Dim pOutGEO As IFeatureClass = App.FeatureClassBuilder2.FeaturesToShapesOfKind(pInputFC, OutputFC_Str, App.ResourceLoader.ane(54199), App.ResourceLoader.ane(55801), fields, 0.0)

            If pOutGEO Is Nothing Then
                ' On failure an error is logged and a failure notice is shown before the dialog is
                ' closed.
                message.AddError(2, App.ResourceLoader.ane(153836) & toolTitle & sMessageEnd)
                done = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54021), toolTitle, True)
                done = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
                Exit Sub
            Else
                done = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), toolTitle, True)
            End If

            ' Success path: the status dialog is closed after the completion notice.
            done = App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            Exit Sub

        Catch
            message.AddError(2, App.ResourceLoader.ane(173671) & Err.Description)
            ' The flag means the dialog is closed only if it was opened, so errors raised during
            ' the earlier parameter handling do not try to close a dialog that never appeared.
            If statusOpen Then App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
            Exit Sub
        End Try

    End Sub

End Class
End Namespace
