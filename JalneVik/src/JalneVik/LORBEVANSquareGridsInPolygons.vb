' Builds square grid polygons inside input polygon features by passing the tool's parameters to
' FeatureClassFactory.CreateSquareGridFromPolygon. ParameterInfo declares eight parameters in a
' fixed order, and Validate and Execute read them only by index 0 through 7, so reordering the
' array changes what every index means. Validate checks values against the cached schema and, when
' the output path has an extension, rewrites the output parameter as a polygon class with
' converted fields. Execute reads each value, reconciles the size and width sources, passes two
' gate checks, removes an output being overwritten, then creates the grid and reports progress
' through DialogHelper.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App
Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the host can ask whether
''' the tool may run in the background.
''' </summary>
Public Class LORBEVANSquareGridsInPolygons
    Implements IGPFunction, IGPToolBackground


    ''' <summary>
    ''' Scratch slot for the value being examined; Validate and Execute both overwrite it for every
    ''' parameter they read, so between calls it holds whatever was read last.
    ''' </summary>
    Private pGPValues As IGPValue
    ''' <summary>
    ''' Holds the schema array during validation. Execute reads the runtime values from its own
    ''' local array.
    ''' </summary>
    Private pGPParameters As IArray
    ''' <summary>
    ''' One helper instance serves every call, for base validation, packing and unpacking values,
    ''' existence checks and deletion of an overwritten output.
    ''' </summary>
    Private gpUtil As GPUtilities = New GPUtilities


    ''' <summary>
    ''' The setter discards assignments, so the getter's result alone decides background execution.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Square Grids In Polygons"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.CreateName(120)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1127
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the running application's directory rather than beside
            ' this assembly.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "SquareGridsInPolygons"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' Returning Nothing leaves parameter rendering to the host's default.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a new array on each read; Validate caches the first one in the field, while Execute
    ''' works from the runtime array it is passed.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'define the parameters
            'array to hold the parameters
            Dim pGPParameters As IArray
            'local storage variables
            Dim pParam As IGPParameterEdit

            ' A single UID instance is shared by both field parameters, so they use the same
            ' custom control.
            Dim pUID As UID = New UIDClass
            Try
                pUID.Value = "com.esri.cct.gp.gui.ORFC.ET_LORBEVANCreateGridDialog"


                'create the array to hold all the parameters
                pGPParameters = New ESRI.ArcGIS.esriSystem.Array
                'create and describe each parameter
                'create a feature layer parameter
                pParam = New GPParameter
                Dim pParamType As IGPFeatureClassDomain
                pParamType = New GPFeatureClassDomain
                ' Only polygon feature layers are accepted as input.
                pParamType.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pParamType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Input Features"
                pParam.Name = "Input_Features"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                'add the parameter to the array
                pGPParameters.Add(pParam)

                ' Index 1: the output feature class, whose path text Validate inspects for an
                ' extension and Execute passes on as the output name.
                pParam = New GPParameter
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Feature Class"
                pParam.Enabled = True
                pParam.Name = "Output_Feature_Class"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParameters.Add(pParam)


                'create a double type parameter
                pParam = New GPParameter
                ' Index 2: a numeric grid size; Execute turns empty or non-numeric text into 0.
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Grid Size Value"
                pParam.Name = "Grid_Size_Value"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pGPParameters.Add(pParam)


                'Add grid ID field parameter 
                pParam = New GPParameter
                ' Index 3: a numeric field of the input whose name goes to the factory alongside
                ' the size value; a name not found in the input becomes an empty string.
                pParam.DataType = New FieldType
                Dim pCodedValueDomainUnits As IGPCodedValueDomain
                Dim pFieldDom As IGPFieldDomain = New GPFieldDomain
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pParam.Domain = pFieldDom
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Add Grid ID Field"
                pParam.Enabled = True
                ' The dependency makes the field list come from the layer chosen as
                ' Input_Features.
                pParam.AddDependency("Input_Features")
                pParam.Name = "Add_Grid_ID_Field"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pUID
                pGPParameters.Add(pParam)

                'Units Value
                pParam = New GPParameter
                ' Index 4: the required unit text.
                pParam.DataType = New GPStringType
                pParam.Value = New GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Units"
                pParam.Enabled = True
                pParam.Name = "Units"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                'add codelist to this
                pCodedValueDomainUnits = New GPCodedValueDomain
                ' The chosen text is passed unchanged to the grid factory as sUnits.
                pCodedValueDomainUnits.AddStringCode("Miles", "Miles")
                pCodedValueDomainUnits.AddStringCode("Feet", "Feet")
                pCodedValueDomainUnits.AddStringCode("Meters", "Meters")
                pCodedValueDomainUnits.AddStringCode("Kilometers", "Kilometers")
                pParam.Domain = pCodedValueDomainUnits
                pGPParameters.Add(pParam)

                ' Add Grid Width parameter
                pParam = New GPParameter
                ' Index 5: a numeric grid width, overridden by the width field when that field
                ' exists.
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Grid Width"
                pParam.Name = "Grid_Width"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pGPParameters.Add(pParam)

                'Add grid width field parameter
                pParam = New GPParameter
                ' Index 6: the width field, restricted to the same four numeric field types as the
                ' ID field.
                pParam.DataType = New FieldType
                Dim pFieldDomW As IGPFieldDomain = New GPFieldDomain
                pFieldDomW.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomW.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomW.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomW.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pParam.Domain = pFieldDomW
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Add Grid Width Field"
                pParam.Enabled = True
                pParam.AddDependency("Input_Features")
                pParam.Name = "Add_Grid_Width_Field"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pUID
                pGPParameters.Add(pParam)

                'add boolean parameter
                pParam = New GPParameter
                ' Index 7: Execute casts this value to IGPBoolean, so it must stay a boolean
                ' parameter.
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ("Create Rotated Rectangles")
                pParam.Enabled = True
                pParam.Name = ("Create_Rotated_Rectangles")
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pGPParameters.Add(pParam)

                Return pGPParameters
            Catch noParamEx As System.Exception
                ' Any failure while building the schema yields Nothing instead of a partial array.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the base validation first, then walks the parameters by index; only index 1, the
    ''' output, gets extra handling. Messages are addressed by parameter index, which is why
    ''' ReplaceError uses i.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim newFeatClass As IFeatureClass = Nothing
        Dim message As IGPMessage
        Dim validateMsgs As IGPMessages = New GPMessages()
        Dim gpParam As IGPParameter
        Dim gpParamCopy As IGPParameter
        Dim gpValueA As String = String.Empty

        Try
            ' Runs before any validation step on every call.
            NativeMethods.SetEnvironmentVariables()
            ' Since we are changing the schema while the tool is executing, create a copy of the original parameters
            ' to pass to the base Validate function (InternalValidate)
            If pGPParameters Is Nothing Then
                ' The schema is built once and reused on later validations of the same tool
                ' instance.
                pGPParameters = ParameterInfo
            End If

            ' The base check pairs each schema entry with the value at the same index in
            ' paramvalues, so both arrays must share order and count.
            validateMsgs = gpUtil.InternalValidate(pGPParameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To pGPParameters.Count - 1
                gpParam = pGPParameters.Element(i)
                gpParamCopy = paramvalues.Element(i)
                pGPValues = gpUtil.UnpackGPValue(gpParamCopy)

                ' Get any errors or warnings or information messages from the base Validate
                message = validateMsgs.GetMessage(i)

                ' Empty values get no extra checks; their base message stays as it is.
                If Not pGPValues.IsEmpty Then
                    If i = 0 Then ' input polygon features
                        If gpUtil.Exists(pGPValues) = True Then

                            gpValueA = pGPValues.GetAsText
                            ' Paths containing a semicolon are passed through PathNormalizer
                            ' before use.
                            If gpValueA.Contains(";") Then
                                gpValueA = PathNormalizer.Normalize(gpValueA)
                            End If
                        End If

                    ElseIf i = 1 Then
                        'check extension field
                        'Output Feature Class
                        Dim txtFile = pGPValues.GetAsText
                        If txtFile.Contains(";") Then
                            txtFile = PathNormalizer.Normalize(txtFile)
                        End If

                        ' An output path with no extension is left to the base validation, and its
                        ' schema is not rewritten.
                        Dim ext As String = FieldHelper.GetExtension(txtFile)
                        If Not ext = "" Then
                            'it is file no fgdb
                            'Test that the correct extension is used
                            Dim gpInputParam As IGPParameter = paramvalues.Element(0)
                            ' The output schema is derived from the input's table description,
                            ' read from paramvalues element 0 rather than from the schema array.
                            Dim gpTempFeaturesClass As IGPValue = gpUtil.UnpackGPValue(gpInputParam)
                            Dim outputFileClass1 As IDETable = gpUtil.DecodeDETable(gpTempFeaturesClass)
                            ' With no decodable input the loop ends and the messages gathered so
                            ' far are returned.
                            If outputFileClass1 Is Nothing Then Exit For
                            Dim defFeatuerClass As IDEFeatureClass = CType(outputFileClass1, IDEFeatureClass)


                            ' enforce the right extension based on workspace type
                            Dim pNewFields As IFieldsEdit = outputFileClass1.Fields
                            ' The input's fields are cloned through IClone so the conversions
                            ' below edit a copy, not the input's description.
                            Dim pCloneIn As IClone = pNewFields

                            Dim pFieldsEdit As IFieldsEdit = pCloneIn.Clone
                            Dim pFields As IFields = Nothing
                            ' The extension picks the FieldHelper conversion; an extension
                            ' matching none of the three resource strings gets an error message
                            ' and ends the loop.
                            If ext = ResourceLoader.GetString(62093) Then 'shapefile
                                pFields = FieldHelper.ToShapefileFields(CType(pFieldsEdit, IFields), Nothing)

                            ElseIf ext = ResourceLoader.GetString(66182) Or ext = ResourceLoader.GetString(62112) Then 'gdb tablefile
                                Dim bOutFileExist = True
                                ' When CheckOutputFile returns True and leaves the flag False, the
                                ' output message becomes an error and validation of later
                                ' parameters stops.
                                If FieldHelper.CheckOutputFile(txtFile, bOutFileExist) Then
                                    If bOutFileExist = False Then
                                        validateMsgs.ReplaceError(i, 2, String.Concat(gpParam.DisplayName, " Output file already exist."))
                                        Exit For
                                    End If
                                End If
                                pFields = FieldHelper.ToGdbFields(CType(pFieldsEdit, IFields))
                            Else
                                validateMsgs.ReplaceError(i, 2, String.Concat(gpParam.DisplayName, "                      Not supported Field format"))
                                Exit For
                            End If
                            ' If a conversion returns Nothing, the cloned fields are kept
                            ' unchanged.
                            If Not pFields Is Nothing Then
                                pFieldsEdit = pFields
                            End If

                            Dim fldid As Long
                            ' FindField returns -1 when the name is absent; an integer gridfld
                            ' field is then appended to the output schema.
                            fldid = pFieldsEdit.FindField("gridfld")
                            If fldid = -1 Then
                                ' フィールドがなかったときのみ処理を行う。
                                Dim pFld As IFieldEdit
                                pFld = New Field
                                pFld.Name = "gridfld"
                                pFld.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pFld)
                            End If

                            ' The output value is cloned before being retyped, then set to polygon
                            ' shape with the prepared fields and packed back into paramvalues
                            ' element 1, so the caller sees the output description of the grid.
                            pCloneIn = pGPValues
                            Dim pPackedOutFeatClass As IGPValue = pCloneIn.Clone
                            Dim pGpDeFeatureClass As IDEFeatureClass = CType(pPackedOutFeatClass, IDEFeatureClass)
                            pGpDeFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            outputFileClass1 = CType(pGpDeFeatureClass, IDETable)
                            outputFileClass1.Fields = pFieldsEdit
                            pPackedOutFeatClass = outputFileClass1
                            gpUtil.PackGPValue(pPackedOutFeatClass, gpParamCopy)

                        End If

                    ElseIf i = 2 Then
                    ElseIf i = 3 Then
                    ElseIf i = 4 Then
                    ElseIf i = 5 Then
                    ElseIf i = 6 Then
                    End If

                End If
            Next
            Return validateMsgs
        Catch noMsgsEx As System.Exception
            ' An error occured while validating. Add it to the validate messages.
            validateMsgs.AddError(2, String.Concat(ResourceLoader.GetString(153516), Err.Description, ResourceLoader.GetString(153523)))
            Return validateMsgs
        End Try

    End Function


    ''' <summary>
    ''' Reads all eight values in order, each unpacked first when it arrives as an IGPVariable. It
    ''' stops with an error or message at the first failed check, and only then deletes and creates
    ''' output. Failures anywhere are caught and reported through the messages object.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim InputFeatures As IFeatureClass = Nothing
        Dim bResultSet As Boolean = False
        Try
            ' Set parameter values to object variables
            'set global savevariables
            Dim pGPParameters As IArray = paramvalues

            ' Get the tool parameter information
            Dim pParam As IGPParameter

            pParam = pGPParameters.Element(0)

            pGPValues = pParam.Value

            ' Values that arrive as variables are unpacked to their underlying value; the same
            ' step repeats for every parameter below.
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)

            End If
            Dim m_QueryFilter As IQueryFilter = Nothing
            ' Fills InputFeatures and a query filter from the layer value; the field lookups below
            ' depend on InputFeatures being set.
            gpUtil.DecodeFeatureLayer(pGPValues, InputFeatures, m_QueryFilter)

            pParam = pGPParameters.Element(1)
            pGPValues = pParam.Value
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)
            End If

            Dim outFc As String = pGPValues.GetAsText
            Dim gpEnvMgr As IGeoProcessorSettings
            gpEnvMgr = envMgr
            ' An existing output is deleted with a warning when overwrite is on, once the checks
            ' below have passed. Otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' When the output does not exist, pOutVal stays Nothing and no deletion happens later.
            If gpUtil.Exists(pGPValues) Then
                If gpEnvMgr.OverwriteOutput Then
                    pOutVal = pGPValues
                Else
                    ' The run ends here before any other parameter is read.
                    message.AddError(2, outFc & ResourceLoader.GetString(153605))
                    Exit Sub
                End If

            End If


            pParam = pGPParameters.Element(2)

            pGPValues = pParam.Value
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)
            End If
            Dim gWidth1 As Double
            ' Empty or non-numeric text becomes 0. For example "12.5" gives 12.5, and "" gives 0.
            If IsNumeric(pGPValues.GetAsText) Then
                gWidth1 = CDbl(pGPValues.GetAsText)
            Else
                gWidth1 = 0
            End If


            pParam = pGPParameters.Element(3)

            pGPValues = pParam.Value
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)
            End If
            Dim gfieldname As String
            gfieldname = pGPValues.GetAsText
            Dim dummy1 As Integer
            ' FindField returns -1 for a name the input lacks, including an empty name, and the
            ' name is then blanked.
            dummy1 = InputFeatures.FindField(gfieldname)
            If dummy1 = -1 Then
                gfieldname = ""
            End If

            ' At least one size source is required. For example, a value of 0 with a field missing
            ' from the input stops the run, while 0 with an existing field proceeds and passes
            ' both to the factory.
            If gWidth1 = 0 And gfieldname = "" Then
                message.AddError(2, "入力または設定のどちらかが必要 : " & "  buffer distance field or value ")
                Exit Sub
            End If


            pParam = pGPParameters.Element(4)
            pGPValues = pParam.Value
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)

            End If

            Dim sUnits As String

            ' The unit text is passed on unchanged.
            sUnits = pGPValues.GetAsText

            pParam = pGPParameters.Element(5)
            pGPValues = pParam.Value
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)
            End If

            Dim gWidth2 As Double

            ' Same numeric rule as the size value: text that is not numeric becomes 0.
            If IsNumeric(pGPValues.GetAsText) Then
                gWidth2 = CDbl(pGPValues.GetAsText)
            Else
                gWidth2 = 0
            End If

            pParam = pGPParameters.Element(6)

            pGPValues = pParam.Value
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)
            End If
            Dim gfieldname2 As String
            gfieldname2 = pGPValues.GetAsText
            Dim dummy As Integer
            dummy = InputFeatures.FindField(gfieldname2)
            ' An existing width field wins. With a width of 50 and field W present, the factory
            ' gets 0 and W; with W absent, it gets 50 and an empty name.
            If dummy = -1 Then
                gfieldname2 = ""
            Else
                gWidth2 = 0
            End If
            'Create Rotated Rectangles(optional)
            pParam = pGPParameters.Element(7)
            pGPValues = pParam.Value
            If TypeOf pGPValues Is IGPVariable Then
                pGPValues = gpUtil.UnpackGPValue(pGPValues)
            End If
            Dim gpCreateRotatedRec As IGPBoolean
            ' If the value is not a boolean, the cast throws and the catch block reports the
            ' error.
            gpCreateRotatedRec = pGPValues
            Dim isCreateRotatedRec As Boolean
            isCreateRotatedRec = gpCreateRotatedRec.Value
            Dim bMessageShown As Boolean
            ' The sum of three table entries must equal 10; otherwise a message is shown and the
            ' run ends before any output is deleted or created.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bMessageShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A second gate that shows the same message and also exits before touching the output.
            If Not KeyTable.CheckExtension(KeyTable.GetExtensionID()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The deferred deletion runs only after every check above has passed, so a rejected
            ' run leaves the existing output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outFc & ResourceLoader.GetString(153542))
                gpUtil.Delete(pOutVal)
            End If

            Dim desc As String
            desc = ResourceLoader.GetString(155425)
            Dim procname As String
            procname = DisplayName
            ' The flag records that this opening SetResult call has happened, so the catch block
            ' issues its closing call only when there is something to close.
            DialogHelper.SetResult(ResourceLoader.GetString(155480), procname, True)
            bResultSet = True
            Dim outFeatureClass As IFeatureClass

            ' The grid ID field, size value, units, width value and width field go as read above; only
            ' the width pair is reduced to one source.
            outFeatureClass = FeatureClassFactory.CreateSquareGridFromPolygon(InputFeatures, outFc, gfieldname, gWidth1, sUnits, gWidth2, gfieldname2, isCreateRotatedRec)


            ' A Nothing result from the factory counts as failure and produces an error message
            ' built from the process name and description.
            If outFeatureClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & procname & desc)

                DialogHelper.SetResult(ResourceLoader.GetString(54021), procname, True)
                ' This closing call, with empty text and False, is the same in both branches and
                ' in the catch block.
                DialogHelper.SetResult(ResourceLoader.GetString(54036), "", False)
                Exit Sub

            Else
                DialogHelper.SetResult(ResourceLoader.GetString(54127), procname, True)
                DialogHelper.SetResult(ResourceLoader.GetString(54036), "", False)

            End If

        Catch noExt As System.Exception
            ' The exception text from Err.Description is appended to a resource string as a
            ' parameterless error.
            message.AddError(2, ResourceLoader.GetString(190889) & Err.Description)
            If bResultSet Then DialogHelper.SetResult(ResourceLoader.GetString(54036), "", False)

        End Try


    End Sub

End Class
End Namespace
