' Registers a geoprocessing tool that takes a polygon feature layer, an output feature class path
' and optional weight, count and limit settings, and passes them to
' FeatureClassFactory.CYVOVOUniformPointsinPolygon to build a point feature class. ParameterInfo
' declares eight parameters in a fixed order. Validate and Execute both read them purely by
' position, so that order is the contract between the three. Validate reports bad values and, for
' the output, packs a point schema derived from the input's fields. Execute unpacks the values,
' checks licensing, removes an existing output when overwriting is allowed and writes start and
' end entries to the tool's log.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Runtime.InteropServices
Imports System.Management
Imports ESRI.ArcGIS.Location
Imports App

Namespace JalneVik
''' <summary>
''' The geoprocessing framework calls ParameterInfo, Validate and Execute on this class; apart from
''' a scratch value and a cached parameter array it keeps no per-run data.
''' </summary>
Public Class LORBEVANUniformPointsInPolygons
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Scratch slot reused for every unpacked parameter value in both Validate and Execute, so
    ''' after either call it holds only the last parameter read.
    ''' </summary>
    Private gpvInputLayer As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call from ParameterInfo; InternalValidate
    ''' checks incoming values against them.
    ''' </summary>
    Private ipGPParameters As IArray
    ''' <summary>
    ''' Helper created once in the constructor and used to unpack, pack, test existence, decode and
    ''' delete values.
    ''' </summary>
    Private ipGpUtilities As GPUtilities

    Sub New()
        ipGpUtilities = New GPUtilities
    End Sub

    ''' <summary>
    ''' Background support is decided by NativeMethods.IsInBackground on each read; values assigned
    ''' through the setter are ignored.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsInBackground()
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return "Uniform Points in Polygon"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.GetFullName(119)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1150
        End Get
    End Property
    ''' <summary>
    ''' The help file path is rebuilt from the application directory on each read.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & "\JalneVik.chm"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return "FunctionMeta.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
        Get
            Return "PointsInPolygons"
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
        ' Licensing for the tool is delegated entirely to KeyTable.CheckLicence.
        Return KeyTable.CheckLicence()
    End Function
    ''' <summary>
    ''' Builds a fresh array on every read, which is why Validate caches it. The position of each
    ''' parameter here is what Validate and Execute index by: 0 input polygons, 1 output, 2 weight
    ''' field, 3 point count, 4 minimum, 5 distribution method, 6 maximum, 7 count field. Any
    ''' exception while building returns Nothing rather than a partial list.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            ' This one control id object is assigned to both field parameters, 2 and 7.
            Dim pUID As UID = New UIDClass
            Dim pGpParameterArray As IArray
            Dim pParameter As IGPParameterEdit
            Dim pFcDomain As IGPFeatureClassDomain
            Dim PFieldDomain As IGPFieldDomain
            Try
                pUID.Value = "{a4cde452-d259-4129-bae1-0815b21b5d72}"
                pGpParameterArray = New ESRI.ArcGIS.esriSystem.Array
                pParameter = New GPParameterClass
                pFcDomain = New GPFeatureClassDomainClass
                ' Limiting the domain to polygons means only polygon layers or classes are offered
                ' for parameter 0.
                pFcDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParameter.DataType = New GPFeatureLayerTypeClass
                pParameter.Domain = pFcDomain
                pParameter.Value = New GPFeatureLayerClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Input Polygon Layer or Feature Class"
                pParameter.Name = "inputLayer"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGpParameterArray.Add(pParameter)

                pParameter = New GPParameterClass
                pParameter.DataType = New DEFeatureClassType
                pParameter.Value = New DEFeatureClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = "Output Uniform Points"
                pParameter.Enabled = True
                pParameter.Name = "outputUniformPoints"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGpParameterArray.Add(pParameter)

                pParameter = New GPParameterClass
                pParameter.DataType = New FieldType
                PFieldDomain = New GPFieldDomainClass
                ' Small integer, integer, single and double are the numeric field types, so only
                ' numeric fields are listed; Validate repeats the check for names typed in by
                ' hand.
                PFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                PFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                PFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                PFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pParameter.Domain = PFieldDomain
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "POI Weight Field"
                pParameter.Enabled = True
                ' The dependency fills the field choices from whatever is chosen as inputLayer.
                pParameter.AddDependency("inputLayer")
                pParameter.Name = "IDField"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParameter.ControlCLSID = pUID
                pGpParameterArray.Add(pParameter)

                pParameter = New GPParameterClass
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Number of Uniform Points in Each Polygon"
                pParameter.Enabled = True
                pParameter.Name = "InPUniformPoints"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pGpParameterArray.Add(pParameter)

                pParameter = New GPParameterClass
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Minimum POI"
                pParameter.Enabled = True
                pParameter.Name = "MinPOI"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pGpParameterArray.Add(pParameter)

                pParameter = New GPParameterClass
                pParameter.DataType = New GPStringType
                pParameter.Value = New GPString
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Amount_Distribution_Method"
                pParameter.Enabled = True
                pParameter.Name = "Amount_Distribution_Method"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The coded value domain restricts the method to these four strings; Execute
                ' passes the chosen text on unchanged.
                Dim psGpCodedValueDomain As IGPCodedValueDomain = New GPCodedValueDomainClass()
                psGpCodedValueDomain.AddStringCode("MINMAX", "MINMAX")
                psGpCodedValueDomain.AddStringCode("POI_SQRT", "POI_SQRT")
                psGpCodedValueDomain.AddStringCode("POI2_SQRT", "POI2_SQRT")
                psGpCodedValueDomain.AddStringCode("POI3_SQRT", "POI3_SQRT")
                pParameter.Domain = psGpCodedValueDomain
                pGpParameterArray.Add(pParameter)

                pParameter = New GPParameterClass
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Maximum POI"
                pParameter.Name = "MaxPOI"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pGpParameterArray.Add(pParameter)

                pParameter = New GPParameterClass
                pParameter.DataType = New FieldType
                Dim pCountFieldDomain As IGPFieldDomain = New GPFieldDomainClass
                pCountFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pCountFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pCountFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pCountFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pParameter.Domain = pCountFieldDomain
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "POI Count Field"
                pParameter.Enabled = True
                ' Also draws its field list from inputLayer. When Execute finds this field on the
                ' input, it sets the maximum to 0.
                pParameter.AddDependency("inputLayer")
                pParameter.Name = "POI_CNT"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParameter.ControlCLSID = pUID
                pGpParameterArray.Add(pParameter)


                Return pGpParameterArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks first, then walks every parameter by index and replaces the message
    ''' at that index with an error for tool-specific problems. Any Exit For stops the walk, so
    ''' parameters after that point get no extra checks on that pass.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Dim gpParam As IGPParameter
        Dim argParam As IGPParameter
        Dim nIDx As Integer
        Dim psMessage As IGPMessage
        Try
            ' Clears the native error state before each validation pass.
            NativeMethods.ErrorReset()
            ' ParameterInfo is read once per instance and reused by later Validate passes.
            If ipGPParameters Is Nothing Then ipGPParameters = IGPFunction_ParameterInfo
            ' InternalValidate yields one message per parameter, which is why GetMessage and
            ' ReplaceError can be addressed by nIDx.
            pMessages = ipGpUtilities.InternalValidate(ipGPParameters, paramvalues, updateValues, True, envMgr)
            For nIDx = 0 To ipGPParameters.Count - 1
                gpParam = ipGPParameters.Element(nIDx)
                argParam = paramvalues.Element(nIDx)
                gpvInputLayer = ipGpUtilities.UnpackGPValue(argParam)
                psMessage = pMessages.GetMessage(nIDx)
                ' Empty values are left to InternalValidate; the checks below apply only to filled
                ' parameters.
                If Not gpvInputLayer.IsEmpty() Then
                    If nIDx = 0 Then
                        If ipGpUtilities.Exists(gpvInputLayer) Then
                            Dim sInput As String
                            sInput = gpvInputLayer.GetAsText
                            If sInput.Contains(":\") Then sInput = PathNormalizer.StripQuotes(sInput)
                        End If
                    ElseIf nIDx = 1 Then
                        ' The output text is mapped to a format string by
                        ' FieldHelper.DetectTypeString. An empty result skips the schema work
                        ' silently, while a non-empty string that matches none of the three
                        ' resource strings becomes an error.
                        Dim sOutput As String
                        sOutput = gpvInputLayer.GetAsText
                        If sOutput.Contains(":\") Then sOutput = PathNormalizer.StripQuotes(sOutput)
                        Dim vTypeString As String
                        vTypeString = FieldHelper.DetectTypeString(sOutput)
                        If vTypeString <> String.Empty Then
                            Dim PGPInputLayer As IGPParameter
                            PGPInputLayer = paramvalues.Element(0)
                            Dim pGpValue As IGPValue
                            pGpValue = ipGpUtilities.UnpackGPValue(PGPInputLayer)
                            Dim pDetable As IDETable
                            ' The schema comes from the input (parameter 0), not from the output;
                            ' if the input cannot be decoded as a table, the walk ends here.
                            pDetable = ipGpUtilities.DecodeDETable(pGpValue)
                            If pDetable Is Nothing Then Exit For
                            Dim pFc As IDEFeatureClass
                            pFc = pDetable
                            Dim pFieldsEdit As IFieldsEdit
                            pFieldsEdit = pDetable.Fields
                            Dim pCloneFields As IClone
                            ' The fields are cloned so later additions go to the copy rather than
                            ' to the input's own collection.
                            pCloneFields = pFieldsEdit
                            Dim pFieldsEdit2 As IFieldsEdit
                            pFieldsEdit2 = pCloneFields.Clone
                            Dim pFields As IFields = Nothing
                            ' Resource string 62093 selects the stats-style field builder; 66182
                            ' or 62112 select the point field builder after a name check.
                            If vTypeString = ResourceLoader.GetString(62093) Then
                                pFields = FieldHelper.BuildOutStatsFields(pFieldsEdit2, Nothing)
                            ElseIf vTypeString = ResourceLoader.GetString(66182) Or vTypeString = ResourceLoader.GetString(62112) Then
                                Dim bExists As Boolean = True
                                ' The output name is rejected and the walk stops only when
                                ' ToCheckOGCFieldName returns True and reports bExists as False; a
                                ' False return skips the name check.
                                If FieldHelper.ToCheckOGCFieldName(sOutput, bExists) Then
                                    If bExists = False Then
                                        pMessages.ReplaceError(nIDx, 2, gpParam.DisplayName & " incorrect structured output field name for filegbd writoing spaces not allowed, text to short, number at the begining")
                                        Exit For
                                    End If
                                End If
                                pFields = FieldHelper.BuildOutPointFields(pFieldsEdit2)
                            Else
                                pMessages.ReplaceError(nIDx, 2, gpParam.DisplayName & " Could not determine output file format. Please check output path")
                                Exit For
                            End If
                            ' A builder that returns Nothing leaves the plain cloned input fields
                            ' in place.
                            If pFields IsNot Nothing Then
                                pFieldsEdit2 = pFields
                            End If

                            Dim pField05 As IFieldEdit
                            ' Each required output field is added only when missing, so a schema
                            ' that already has them gains no duplicates. For example, input fields
                            ' OBJECTID and Shape lead to only InPolyFID and POI_UID being added.
                            Dim i As Long = pFieldsEdit2.FindField("OBJECTID")
                            If i = -1 Then
                                pField05 = New Field
                                pField05.Name = "OBJECTID"
                                pField05.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pFieldsEdit2.AddField(pField05)
                            End If
                            i = pFieldsEdit2.FindField("Shape")
                            If i = -1 Then
                                pField05 = New ESRI.ArcGIS.Geodatabase.Field
                                pField05.Name = "Shape"
                                pField05.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
                                ' The new geometry field is defined as point, matching the
                                ' ShapeType set further down.
                                Dim pGeomDef As IGeometryDefEdit = New GeometryDefClass
                                pGeomDef.GeometryType = esriGeometryType.esriGeometryPoint
                                pField05.GeometryDef = pGeomDef
                                pFieldsEdit2.AddField(pField05)
                            End If
                            i = pFieldsEdit2.FindField("InPolyFID")
                            If i = -1 Then
                                pField05 = New ESRI.ArcGIS.Geodatabase.Field
                                pField05.Name = "InPolyFID"
                                pField05.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                pFieldsEdit2.AddField(pField05)
                            End If
                            i = pFieldsEdit2.FindField("POI_UID")
                            If i = -1 Then
                                pField05 = New ESRI.ArcGIS.Geodatabase.Field
                                pField05.Name = "POI_UID"
                                pField05.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                pFieldsEdit2.AddField(pField05)
                            End If
                            ' gpvInputLayer still holds the output value here, so this clones the
                            ' output's feature class description. The clone becomes a point class
                            ' carrying the built fields and is packed back into the output
                            ' parameter, so the dialog and chained tools see that schema.
                            pCloneFields = gpvInputLayer
                            pGpValue = pCloneFields.Clone
                            pFc = pGpValue
                            pFc.ShapeType = esriGeometryType.esriGeometryPoint
                            pDetable = pFc
                            pDetable.Fields = pFieldsEdit2
                            pGpValue = pDetable
                            ipGpUtilities.PackGPValue(pGpValue, argParam)
                        End If
                    ElseIf nIDx = 2 Then
                        Dim InField As String
                        InField = gpvInputLayer.GetAsText()
                        Dim gpvinputlayer01 As IGPParameter
                        gpvinputlayer01 = paramvalues.Element(0)
                        Dim pGPValue As IGPValue
                        pGPValue = ipGpUtilities.UnpackGPValue(gpvinputlayer01)
                        If ipGpUtilities.Exists(pGPValue) Then
                            Dim pTable As IDETable
                            pTable = ipGpUtilities.DecodeDETable(pGPValue)
                            If pTable Is Nothing Then Exit For
                            ' FindField returns -1 for a name that is not on the table, which
                            ' leads to the existing-field error below.
                            Dim fieldIndex As Integer = pTable.Fields.FindField(InField)
                            If fieldIndex <> -1 Then
                                Dim pField As IField = pTable.Fields.Field(fieldIndex)
                                ' esriFieldType numbers SmallInteger, Integer, Single and Double
                                ' as 0 to 3. Any higher type, such as text, date, OID or geometry,
                                ' is rejected as non-numeric.
                                If pField.Type > ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble Then
                                    pMessages.ReplaceError(nIDx, 2, gpParam.Name & " input must be an number")
                                End If
                            Else
                                pMessages.ReplaceError(nIDx, 2, gpParam.Name & " input select a existing feature or layer")
                            End If
                        End If
                    ElseIf nIDx = 3 Then
                        ' The text is compared with 0 through Visual Basic's implicit conversion,
                        ' so "-2" fails while "0" and "5" pass.
                        If gpvInputLayer.GetAsText < 0 Then
                            pMessages.ReplaceError(nIDx, 2, gpParam.DisplayName & " value must be greater or equal to 0")
                        End If
                    End If
                End If
            Next nIDx
            Return pMessages
        Catch ex As Exception
            ' An exception adds one general error rather than replacing a per-parameter message.
            pMessages.AddError(2, "Error in ET UniformPointsInPolygons Validate method " & Err.Description & " - Hiba31")
            Return pMessages
        End Try
    End Function
    ''' <summary>
    ''' Reads all eight parameters by position and unpacks any that are variables. It then checks
    ''' the required combinations and licensing before any output is deleted or created. Each early
    ''' Exit Sub leaves an error or message behind.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim nMinPOI As Double
        Dim InitialPT As Integer
        Dim gpInFc As IFeatureClass = Nothing
        Dim pResultFC As IFeatureClass
        Dim gpParam As IGPParameter
        Dim gpInFCQFilter As IQueryFilter
        Dim gpOutFC As String
        Dim pInText As String = String.Empty
        Dim bLogOpen As Boolean = False
        Try
            ' From here on a local ipGPParameters holds this run's values, so the field keeps the
            ' definitions from ParameterInfo for a later Validate.
            Dim ipGPParameters As IArray = paramvalues
            ' Index 0 is the polygon input. Every parameter below follows the same pattern: read
            ' it, then unpack it if it is a variable.
            gpParam = ipGPParameters.Element(0)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            gpInFCQFilter = Nothing
            ' DecodeFeatureLayer fills gpInFc and gpInFCQFilter through their ByRef arguments.
            ipGpUtilities.DecodeFeatureLayer(gpvInputLayer, gpInFc, gpInFCQFilter)
            gpParam = ipGPParameters.Element(1)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            ' The output is kept as its text path, and that string is what the factory receives.
            gpOutFC = gpvInputLayer.GetAsText
            Dim pGeoProcessorSettings As IGeoProcessorSettings
            pGeoProcessorSettings = envMgr
            ' With OverwriteOutput on, the existing output is deleted before the new class is
            ' created, once the checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output either stops the run or, when overwriting is on, is kept in
            ' pOutVal to be deleted later.
            If ipGpUtilities.Exists(gpvInputLayer) Then
                If pGeoProcessorSettings.OverwriteOutput = True Then
                    pOutVal = gpvInputLayer
                Else
                    message.AddError(2, gpOutFC & " output exists uncheck overwrite output or select a new name")
                    Exit Sub
                End If
            End If
            gpParam = ipGPParameters.Element(2)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            If Not gpvInputLayer.IsEmpty Then
                pInText = Trim(gpvInputLayer.GetAsText)
                ' A weight field name that is not on the input is treated as no field rather than
                ' as an error.
                If gpInFc.FindField(pInText) = -1 Then pInText = "" 'so that if pInText doesn't exist set it to have no value 
            Else
                pInText = ""
            End If

            gpParam = ipGPParameters.Element(3)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            If Not gpvInputLayer.IsEmpty Then
                ' CInt rounds to the nearest integer with ties to even, so "7.4" gives 7 and "2.5"
                ' gives 2; an empty value leaves 0.
                InitialPT = CInt(gpvInputLayer.GetAsText)
            End If
            ' The run needs a real weight field or a non-zero count. For example, an empty field
            ' with a count of 0.3, which rounds to 0, is refused.
            If pInText = "" And InitialPT = 0 Then
                message.AddError(2, "You must enter a Value for at least one of these parameters: Input Field or Number of Uniform Points in Each Polygon ")
                Exit Sub
            End If

            gpParam = ipGPParameters.Element(4)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            If Not gpvInputLayer.IsEmpty Then
                ' An empty minimum stays 0.
                nMinPOI = CDbl(gpvInputLayer.GetAsText)
            End If
            gpParam = ipGPParameters.Element(5)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            ' The distribution method is required and limited to four codes, and its text goes
            ' through as is.
            Dim strdis As String = gpvInputLayer.GetAsText
            gpParam = ipGPParameters.Element(6)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            Dim nMaxPOI As Double
            ' A maximum that is non-numeric or empty becomes 0.
            If IsNumeric(gpvInputLayer.GetAsText) Then
                nMaxPOI = CDbl(gpvInputLayer.GetAsText)
            Else
                nMaxPOI = 0
            End If
            gpParam = ipGPParameters.Element(7)
            gpvInputLayer = gpParam.Value
            If TypeOf gpvInputLayer Is IGPVariable Then
                gpvInputLayer = ipGpUtilities.UnpackGPValue(gpvInputLayer)
            End If
            Dim PoiCNTField As String = gpvInputLayer.GetAsText
            ' When the count field exists on the input, the maximum is forced to 0; otherwise the
            ' field name is cleared before the factory call.
            If Not gpInFc.FindField(PoiCNTField) = -1 Then
                nMaxPOI = 0
            Else
                PoiCNTField = ""
            End If
            ' The run stops with resource message 148 unless twice Offsets(5) plus Offsets(2) plus
            ' Offsets(9) equals 10.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ErrorMessages(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' A failed licence option check stops the run with the same message, still before any
            ' output is touched.
            If KeyTable.CheckLicenceOption(KeyTable.CheckLicenceString()) = False Then
                NativeMethods.ErrorMessages(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' Deletion happens only after every check has passed, so a refused run leaves the old
            ' output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(gpOutFC & " output exists and it will be overwritten")
                ipGpUtilities.Delete(pOutVal)
            End If
            Dim bWriteLogFile As Boolean
            Dim sFailed As String = " - failed!"
            Dim sToolName As String = DisplayName
            ' bLogOpen is set right after the log is started, so the catch block knows whether to
            ' write the closing log entry.
            bWriteLogFile = DialogHelper.BeginnigTheLogFiles("Uniform Points in Polygon", sToolName, True)
            bLogOpen = True
            ' All gathered settings go to the factory in one call, and a Nothing result is treated
            ' as failure.
            pResultFC = FeatureClassFactory.CYVOVOUniformPointsinPolygon(gpInFc, gpOutFC, pInText, InitialPT, strdis, nMaxPOI, PoiCNTField, nMinPOI)

            ' On failure an error is added and log entries for resources 54021 and 54036 are
            ' written. Success writes 54127 and then 54036.
            If pResultFC Is Nothing Then
                message.AddError(2, "Uniform Points in Polygon " & sToolName & sFailed)
                DialogHelper.BeginnigTheLogFiles(ResourceLoader.GetString(54021), sToolName, True)
                DialogHelper.BeginnigTheLogFiles(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If
            DialogHelper.BeginnigTheLogFiles(ResourceLoader.GetString(54127), sToolName, True)
            DialogHelper.BeginnigTheLogFiles(ResourceLoader.GetString(54036), "", False)

        Catch ex As Exception
            ' Any exception adds an error with Err.Description and writes the 54036 log entry only
            ' if the log was started.
            message.AddError(2, "Error in Creating Target Standardisation layer - Hiba21 " & Err.Description)
            If bLogOpen Then DialogHelper.BeginnigTheLogFiles(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
