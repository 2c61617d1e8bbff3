' Implements a geoprocessing tool that writes the features of one feature layer to a Google Earth
' KML file, or to a KMZ archive that holds such a file. ParameterInfo defines eighteen parameters
' in a fixed order. Validate and Execute both address them only by position, so the order in
' ParameterInfo, the indexes in Validate and the Element(n) reads in Execute must change together.
' Validate enables and disables dependent parameters according to the input's shape type, the Z
' source and the Label switch, and records in bHasFields whether the input has fields. Execute
' reads every value and fills in defaults for blanks, decides how coordinates are converted, and
' builds a NativeMethods.LayerSettings with a style table. It then passes that to bCreateKml,
' which streams one placemark per feature through NativeMethods and zips the result when the
' output is KMZ.
Imports System.IO
Imports System.Xml
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

Namespace JalneVik
''' <summary>
''' Exposed to the host as both IGPFunction and IGPToolBackground. The instance keeps m_paramInfo
''' and bHasFields from one Validate call to the next, while m_val is only a scratch slot that every
''' method reading parameters overwrites.
''' </summary>
Public Class LORBEVANExportToGoogleEarth
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value. Validate and Execute each
    ''' overwrite it before every read, so no logic should depend on what it holds between calls.
    ''' </summary>
    Private m_val As IGPValue
    ''' <summary>
    ''' Parameter definitions built by ParameterInfo on the first Validate and reused on later ones.
    ''' Execute declares a local of the same name and does not read this field.
    ''' </summary>
    Private m_paramInfo As IArray
    ''' <summary>
    ''' One GPUtilities instance shared by all methods for unpacking and packing values, decoding
    ''' layers, checking existence and deleting an existing output.
    ''' </summary>
    Private m_gpUtilities As IGPUtilities = New GPUtilities
    ''' <summary>
    ''' Result of NativeMethods.HasFields for the input feature class. It is set while Validate
    ''' handles index 0 and read when the same loop reaches index 5. When index 0 is empty or does
    ''' not exist, the value from an earlier Validate stays in place, starting from False.
    ''' </summary>
    Private bHasFields As Boolean = False

    ''' <summary>
    ''' Background capability is asked of NativeMethods.CanRunInBackground on every read; values
    ''' passed to the setter are discarded.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private ReadOnly Property _IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return LORBEVANGlobals88.et_ExportToGoogleEarth_Name
        End Get
    End Property

    Private ReadOnly Property _IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object is looked up in NameFactory with the fixed key 84 rather than built
            ' here.
            Return NameFactory.GetToolName(84)
        End Get
    End Property

    Private ReadOnly Property _IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1140
        End Get
    End Property

    Private ReadOnly Property _IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file name is appended directly to the application directory with no
            ' separator added, so the constant must supply its own leading path separator.
            Return My.Application.Info.DirectoryPath & LORBEVANGlobals88.et_ExportToGoogleEarth_HelpFileName
        End Get
    End Property

    Private ReadOnly Property _IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return LORBEVANGlobals88.et_ExportToGoogleEarth_XMLName
        End Get
    End Property

    Private ReadOnly Property _IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return LORBEVANGlobals88.et_ExportToGoogleEarth_Desc
        End Get
    End Property

    Private ReadOnly Property _IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function _IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function _IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is delegated entirely to KeyTable.IsLicensed; Execute separately checks
        ' KeyTable.IsEnabled before it writes anything.
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a new array of eighteen parameters each time it is read, at positions 0 to 17.
    ''' Validate and Execute use these same positions, so inserting or reordering a parameter here
    ''' means updating both of them. Any exception during the build makes the property return
    ''' Nothing instead of a partial array.
    ''' </summary>
    Private ReadOnly Property _IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' The same control class id is attached to both field parameters, indexes 3 and 6, so
            ' they share one picker control.
            Dim clsid As UID = New UIDClass
            Try
                clsid.Value = LORBEVANGlobals88.GPTextSymbol_ClassID
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim parameter As IGPParameterEdit = New GPParameter

                ' Index 0, the required input feature layer. Indexes 3 and 6 depend on it for
                ' their field lists, and Validate reads its shape type to enable the extrusion and
                ' label parameters.
                parameter.DataType = New GPFeatureLayerType
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_InputFeatures_PD
                parameter.Name = LORBEVANGlobals88.param_InputFeatures_N
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 1, the required output file. Validate accepts only KMZ or KML extensions,
                ' and Execute deletes or refuses an existing file depending on the overwrite
                ' setting.
                parameter.DataType = New DEFileType
                parameter.Value = New DEFile
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = LORBEVANGlobals88.param_OutputFile_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_OutputFile_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 2, an optional layer-name string that Execute reads into layerName.
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_LayerName_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_LayerName_PD
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 3, the field whose value names each placemark. The domain admits the four
                ' numeric types and strings, and AddDependency fills the field list from index 0's
                ' feature class.
                parameter.DataType = New FieldType
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                parameter.Domain = fieldDomain
                parameter.Value = New Field
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_Desc_PD
                parameter.Enabled = True
                parameter.AddDependency(LORBEVANGlobals88.param_InputFeatures_N)
                parameter.Name = LORBEVANGlobals88.param_Desc_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameter.ControlCLSID = clsid
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 4, transparency, an optional long that Execute turns into an integer.
                parameter.DataType = New GPLongType
                parameter.Value = New GPLong
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_LayerTrans_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_LayerTrans_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim numericDomain As IGPNumericDomain = New GPNumericDomain
                ' Transparency may be left blank (Execute then uses 0) and lies in 0 to 100
                ' inclusive. Execute passes it to ColorToHex for both the line and the polygon colour.
                numericDomain.AllowEmpty = True
                numericDomain.LowLimit = 0
                numericDomain.LowLimitInclusive = True
                numericDomain.SetHighLimit(True, 100)
                parameter.Domain = numericDomain
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 5, the source of heights. Its four codes decide which of indexes 6 to 10
                ' Validate enables, and Execute stores the chosen code in layerZFrom.
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_ZFrom_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_ZFrom_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim codedValueDomain As IGPCodedValueDomain = New GPCodedValueDomain
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kAboveGroundC_CV, LORBEVANGlobals88.kAboveGroundC_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kRelativeC_CV, LORBEVANGlobals88.kRelativeC_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kAbsoluteC_CV, LORBEVANGlobals88.kAbsoluteC_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kGroundC_CV, LORBEVANGlobals88.kGroundC_CV)
                parameter.Domain = codedValueDomain
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 6, the height field, restricted to numeric types. Execute uses its name as
                ' the Z value when index 5 is kRelativeC_CV.
                parameter.DataType = New FieldType
                fieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                parameter.Domain = fieldDomain
                parameter.Value = New Field
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_HeightField_PD
                parameter.Enabled = True
                parameter.AddDependency(LORBEVANGlobals88.param_InputFeatures_N)
                parameter.Name = LORBEVANGlobals88.param_HeightField_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameter.ControlCLSID = clsid
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 7, a fixed Z value. Execute uses it only when index 5 is kAbsoluteC_CV,
                ' and it turns blank or non-numeric text into 0.
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_ZValue_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_ZValue_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 8, Z units; Execute replaces a blank value with kFt_CV.
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_ZUnits_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_ZUnits_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                codedValueDomain = New GPCodedValueDomain
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kFt_CV, LORBEVANGlobals88.kFt_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kMeters_CV, LORBEVANGlobals88.kMeters_CV)
                parameter.Domain = codedValueDomain
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 9, the altitude setting. Execute replaces a blank value with kAbsolute_CV,
                ' and bCreateKml maps the code to the altitude string written with each placemark.
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_ZSettings_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_ZSettings_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                codedValueDomain = New GPCodedValueDomain
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kAbsolute_CV, LORBEVANGlobals88.kAbsolute_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kRelativeToGround_CV, LORBEVANGlobals88.kRelativeToGround_CV)
                parameter.Domain = codedValueDomain
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 10, whether features are extruded; bCreateKml uses it to set the height
                ' offset string.
                parameter.DataType = New GPBooleanType
                parameter.Value = New GPBoolean
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_Extrude_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_Extrude_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 11, the extrusion line colour. Each of these nine codes has a branch in
                ' lcolor1, and a code added here without one there falls through to gray.
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_ExtrudeLineColor_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_ExtrudeLineColor_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                codedValueDomain = New GPCodedValueDomain
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kWhite_CV, LORBEVANGlobals88.kWhite_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kGreen_CV, LORBEVANGlobals88.kGreen_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kBlue_CV, LORBEVANGlobals88.kBlue_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kRed_CV, LORBEVANGlobals88.kRed_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kCyan_CV, LORBEVANGlobals88.kCyan_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kMagenta_CV, LORBEVANGlobals88.kMagenta_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kYellow_CV, LORBEVANGlobals88.kYellow_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kGray_CV, LORBEVANGlobals88.kGray_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kBlack_CV, LORBEVANGlobals88.kBlack_CV)
                parameter.Domain = codedValueDomain
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 12, the extrusion polygon colour, using the same nine codes as index 11.
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_ExtrudePolyColor_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_ExtrudePolyColor_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                codedValueDomain = New GPCodedValueDomain
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kWhite_CV, LORBEVANGlobals88.kWhite_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kGreen_CV, LORBEVANGlobals88.kGreen_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kBlue_CV, LORBEVANGlobals88.kBlue_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kRed_CV, LORBEVANGlobals88.kRed_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kCyan_CV, LORBEVANGlobals88.kCyan_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kMagenta_CV, LORBEVANGlobals88.kMagenta_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kYellow_CV, LORBEVANGlobals88.kYellow_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kGray_CV, LORBEVANGlobals88.kGray_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kBlack_CV, LORBEVANGlobals88.kBlack_CV)
                parameter.Domain = codedValueDomain
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 13, the extrusion multiplier. Execute defaults it to 1 and writes it as
                ' the size part of the polyline and polygon styles.
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_ExtrusionMultiplier_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_ExtrusionMultiplier_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 14, whether to label. Validate forces it to True for point and multipoint
                ' layers, and enables indexes 15 and 16 only while it is checked.
                parameter.DataType = New GPBooleanType
                parameter.Value = New GPBoolean
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_Label_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_Label_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 15, the label symbol. It is created disabled until Validate sees index 14
                ' checked, and Execute replaces a blank value with kDarkGreen_CV.
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_LabelSymbol_PD
                parameter.Enabled = False
                parameter.Name = LORBEVANGlobals88.param_LabelSymbol_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                codedValueDomain = New GPCodedValueDomain
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kBlack2_CV, LORBEVANGlobals88.kBlack2_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kDarkBlue_CV, LORBEVANGlobals88.kDarkBlue_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kDarkGreen_CV, LORBEVANGlobals88.kDarkGreen_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kDarkGray_CV, LORBEVANGlobals88.kDarkGray_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kLightGreen_CV, LORBEVANGlobals88.kLightGreen_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kLightGray_CV, LORBEVANGlobals88.kLightGray_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kOrange_CV, LORBEVANGlobals88.kOrange_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kRed2_CV, LORBEVANGlobals88.kRed2_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kWhite2_CV, LORBEVANGlobals88.kWhite2_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kLabelSymbol10_CV, LORBEVANGlobals88.kLabelSymbol10_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kPolygon_CV, LORBEVANGlobals88.kPolygon_CV)
                codedValueDomain.AddStringCode(LORBEVANGlobals88.kLabelSymbol12_CV, LORBEVANGlobals88.kLabelSymbol12_CV)
                parameter.Domain = codedValueDomain
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 16, the label scale multiplier, also created disabled. Execute defaults it
                ' to 1 and uses it as the size in the point style.
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_LabelScaleMultiplier_PD
                parameter.Enabled = False
                parameter.Name = LORBEVANGlobals88.param_LabelScaleMultiplier_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                parameter = New GPParameter
                ' Index 17, smoothing, an optional long from 0 to 15 inclusive that may be left
                ' blank; Execute uses 6 when it is blank.
                parameter.DataType = New GPLongType
                parameter.Value = New GPLong
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LORBEVANGlobals88.param_Smoothing_PD
                parameter.Enabled = True
                parameter.Name = LORBEVANGlobals88.param_Smoothing_N
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim numericDomain2 As IGPNumericDomain = New GPNumericDomain
                numericDomain2.AllowEmpty = True
                numericDomain2.LowLimit = 0
                numericDomain2.LowLimitInclusive = True
                numericDomain2.SetHighLimit(True, 15)
                parameter.Domain = numericDomain2
                parameterArray.Add(parameter)
                Return parameterArray
            Catch
                ' A failure anywhere in the build gives Nothing rather than a partially filled
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    ' Returns the messages created from tool validation. 
    Private Function _IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As System.Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' Runs the host's internal checks first, then walks every parameter by index. Along the
        ' way it sets Enabled on dependent parameters and replaces the message at an index with
        ' its own error or warning. featClass is filled only when index 0 names an existing layer.
        Dim featClass As IFeatureClass = Nothing
        Dim gpMessages As IGPMessages = New GPMessages
        Dim gpMessage As IGPMessage
        Try
            ' The extension check runs before any validation; if it throws, the Catch turns the
            ' exception into a single error message.
            NativeMethods.ExtensionCheck()

            ' begin by setting the input fieldname values and list
            If m_paramInfo Is Nothing Then m_paramInfo = _IGPFunction_ParameterInfo
            ' InternalValidate returns one message per parameter, so GetMessage(i) and
            ' ReplaceError(i, ...) below refer to the same index as the parameter.
            gpMessages = m_gpUtilities.InternalValidate(m_paramInfo, paramvalues, updateValues, True, envMgr)

            ' Enable states of indexes 6 to 16 are written from earlier iterations (indexes 0, 5
            ' and 14) before those indexes get their own turn. A parameter's state can therefore
            ' depend on any parameter that comes before it in the list.
            For i As Integer = 0 To m_paramInfo.Count - 1
                Dim param As IGPParameter = m_paramInfo.Element(i)
                Dim paramValue As IGPParameter = paramvalues.Element(i)
                ' Each parameter is unpacked so that variables and layer references yield their
                ' underlying value before it is tested for emptiness.
                m_val = m_gpUtilities.UnpackGPValue(paramValue)
                gpMessage = gpMessages.GetMessage(i)

                ' Non-empty values get the per-index checks below; empty values of the height
                ' field and the Z value are handled in the Else branch further down.
                If Not m_val.IsEmpty Then
                    If i = 0 Then
                        ' The layer is decoded only when it exists. An empty or missing input
                        ' therefore leaves the enable states and bHasFields as the previous call
                        ' set them.
                        If m_gpUtilities.Exists(m_val) Then
                            Dim fStr As String = m_val.GetAsText
                            If fStr.Contains(LORBEVANGlobals88.kQt) Then
                                fStr = PathNormalizer.RemoveQuotes(fStr)
                            End If
                            Dim queryFilter As IQueryFilter = Nothing
                            ' DecodeFeatureLayer fills featClass from the layer value; the query
                            ' filter it returns is not used here.
                            m_gpUtilities.DecodeFeatureLayer(m_val, featClass, queryFilter)
                            ' Polygons enable all four extrusion and label parameters (11 to 14).
                            ' Polylines disable only the extrusion line colour, and points or
                            ' multipoints disable all four.
                            If featClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                                pParamEdit = paramvalues.Element(11) ' Extrude Line Color
                                pParamEdit.Enabled = True
                                pParamEdit = paramvalues.Element(12) ' Extrude Poly Color
                                pParamEdit.Enabled = True
                                pParamEdit = paramvalues.Element(13) ' Extrusion Multiplier
                                pParamEdit.Enabled = True
                                pParamEdit = paramvalues.Element(14) ' Label
                                pParamEdit.Enabled = True
                            ElseIf featClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                                pParamEdit = paramvalues.Element(11) ' Extrude Line Color
                                pParamEdit.Enabled = False
                                pParamEdit = paramvalues.Element(12) ' Extrude Poly Color
                                pParamEdit.Enabled = True
                                pParamEdit = paramvalues.Element(13) ' Extrusion Multiplier
                                pParamEdit.Enabled = True
                                pParamEdit = paramvalues.Element(14) ' Label
                                pParamEdit.Enabled = True
                            ElseIf featClass.ShapeType = esriGeometryType.esriGeometryMultipoint Or featClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                                Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                                pParamEdit = paramvalues.Element(11) ' Extrude Line Color
                                pParamEdit.Enabled = False
                                pParamEdit = paramvalues.Element(12) ' Extrude Poly Color
                                pParamEdit.Enabled = False
                                pParamEdit = paramvalues.Element(13) ' Extrusion Multiplier
                                pParamEdit.Enabled = False
                                pParamEdit = paramvalues.Element(14) ' Label is set to True
                                ' For point and multipoint input, the Label value is packed as
                                ' True before the parameter is disabled. Execute then always
                                ' labels such layers, and when the loop reaches index 14 it sees
                                ' True and enables 15 and 16, unless the loop ended early at index
                                ' 1.
                                Dim gpBool As IGPBoolean = New GPBoolean
                                gpBool.Value = True
                                m_gpUtilities.PackGPValue(gpBool, paramvalues.Element(14))
                                pParamEdit.Enabled = False
                            End If

                            ' Recorded here for the check at index 5; index 0 is always visited
                            ' first in the loop.
                            bHasFields = NativeMethods.HasFields(featClass)
                        End If

                    ElseIf i = 1 Then
                        ' Quotes are stripped from the output path before its folder and extension
                        ' are examined.
                        Dim fName As String = m_val.GetAsText
                        If fName.Contains(LORBEVANGlobals88.kQt) Then fName = PathNormalizer.RemoveQuotes(fName)
                        Dim layerName As String = FieldHelper.ShapeFileName(fName)

                        ' The parent of the output path is the folder that must exist and be
                        ' writable; for an output of C:\out\roads.kmz the folder checked is
                        ' C:\out.
                        Dim dirInfo As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(fName)
                        dirInfo = dirInfo.Parent
                        If dirInfo.Exists Then
                            ' A read-only or missing folder replaces index 1's message with an
                            ' error and leaves the loop with Exit For. Parameters after index 1
                            ' then get no checks or enable changes in this pass.
                            If (dirInfo.Attributes And IO.FileAttributes.ReadOnly) > 0 Then
                                gpMessages.ReplaceError(i, 2, param.DisplayName & LORBEVANGlobals88.kParamFolder & dirInfo.Name & LORBEVANGlobals88.kParamReadOnly)
                                Exit For
                            End If
                        Else
                            gpMessages.ReplaceError(i, 2, param.DisplayName & LORBEVANGlobals88.kParamFolder & dirInfo.Name & LORBEVANGlobals88.kParamMissing)
                            Exit For
                        End If

                        ' The last four characters, upper-cased, must equal ET.Catalog.extKMZ or
                        ' LORBEVANGlobals88.extKML; any other ending gives index 1 an error.
                        Dim typeName As String = UCase(Right(fName, 4))
                        ' Checks that the file has a KMZ or KML extension 
                        If typeName <> ET.Catalog.extKMZ And typeName <> LORBEVANGlobals88.extKML Then
                            gpMessages.ReplaceError(i, 2, LORBEVANGlobals88.kStringExtensionError)
                        Else
                            ' An existing file with an accepted extension only draws a warning. At
                            ' run time Execute either deletes it or refuses, according to the
                            ' overwrite setting.
                            If m_gpUtilities.Exists(m_val) Then
                                gpMessages.ReplaceWarning(i, LORBEVANGlobals88.kFileExistsWarning)
                            End If
                        End If

                    ElseIf i = 2 Then

                    ElseIf i = 3 Then

                    ElseIf i = 4 Then

                    ElseIf i = 5 Then
                        ' The Z source decides which of indexes 6 (height field), 7 (Z value), 8
                        ' (units), 9 (altitude setting) and 10 (extrude) apply. kAboveGroundC_CV
                        ' enables 8 to 10, kRelativeC_CV adds 6, kAbsoluteC_CV adds 7, and
                        ' kGroundC_CV disables all five.
                        Dim layerWField As String = m_val.GetAsText
                        If layerWField = LORBEVANGlobals88.kAboveGroundC_CV Then
                            Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                            pParamEdit = paramvalues.Element(6)
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(7)
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(8)
                            pParamEdit.Enabled = True
                            pParamEdit = paramvalues.Element(9)
                            pParamEdit.Enabled = True

                            pParamEdit = paramvalues.Element(10)
                            pParamEdit.Enabled = True

                            ' kAboveGroundC_CV requires the input to have fields, using the
                            ' bHasFields value recorded at index 0 or kept from an earlier call.
                            If bHasFields = False Then
                                gpMessages.ReplaceError(i, 2, LORBEVANGlobals88.kLayerNoFields)
                            End If

                        ElseIf layerWField = LORBEVANGlobals88.kRelativeC_CV Then
                            Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                            pParamEdit = paramvalues.Element(6)
                            pParamEdit.Enabled = True
                            pParamEdit = paramvalues.Element(7)
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(8)
                            pParamEdit.Enabled = True
                            pParamEdit = paramvalues.Element(9)
                            pParamEdit.Enabled = True

                            pParamEdit = paramvalues.Element(10)
                            pParamEdit.Enabled = True
                        ElseIf layerWField = LORBEVANGlobals88.kAbsoluteC_CV Then
                            Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                            pParamEdit = paramvalues.Element(6)
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(7)
                            pParamEdit.Enabled = True
                            pParamEdit = paramvalues.Element(8)
                            pParamEdit.Enabled = True
                            pParamEdit = paramvalues.Element(9)
                            pParamEdit.Enabled = True

                            pParamEdit = paramvalues.Element(10)
                            pParamEdit.Enabled = True
                        ElseIf layerWField = LORBEVANGlobals88.kGroundC_CV Then

                            Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                            pParamEdit = paramvalues.Element(6)
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(7)
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(8)
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(9)
                            pParamEdit.Enabled = False

                            pParamEdit = paramvalues.Element(10)
                            pParamEdit.Enabled = False

                        End If

                    ElseIf i = 6 Then

                    ElseIf i = 7 Then

                    ElseIf i = 8 Then ' Z Units

                    ElseIf i = 9 Then ' Z Settings

                    ElseIf i = 10 Then ' Extrude

                    ElseIf i = 11 Then ' Extrude Line Color

                    ElseIf i = 12 Then ' Extrude Poly Color

                    ElseIf i = 13 Then ' Extrusion Multiplier

                    ElseIf i = 14 Then ' Label is Checked
                        ' m_val is cast to IGPBoolean, which relies on index 14 being a boolean
                        ' parameter. Checked enables the label symbol and scale multiplier;
                        ' unchecked disables both.
                        Dim gpBoolean As IGPBoolean = m_val
                        Dim bLabel As Boolean = gpBoolean.Value
                        If bLabel = True Then
                            Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                            pParamEdit = paramvalues.Element(15) ' Label Symbol
                            pParamEdit.Enabled = True
                            pParamEdit = paramvalues.Element(16) ' Label Scale Multiplier
                            pParamEdit.Enabled = True

                        Else
                            Dim pParamEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                            pParamEdit = paramvalues.Element(15) ' Label Symbol
                            pParamEdit.Enabled = False
                            pParamEdit = paramvalues.Element(16) ' Label Scale Multiplier
                            pParamEdit.Enabled = False

                        End If

                    ElseIf i = 15 Then  ' Label Symbol

                    ElseIf i = 16 Then  ' Label Scale Multiplier

                    ElseIf i = 17 Then  ' Smoothing

                    Else

                    End If

                Else
                    ' Empty values are errors only where the Z source needs them: a blank height
                    ' field under kRelativeC_CV, or a blank Z value under kAbsoluteC_CV. The Z
                    ' source is unpacked afresh from index 5 because m_val now holds the empty
                    ' value.
                    If i = 6 Then ' Height Field
                        Dim layerWField As IGPParameter = paramvalues.Element(5)
                        Dim pVal As IGPValue = m_gpUtilities.UnpackGPValue(layerWField)
                        Dim zSetting As String = pVal.GetAsText
                        If zSetting = LORBEVANGlobals88.kRelativeC_CV Then
                            gpMessages.ReplaceError(i, 2, param.DisplayName & LORBEVANGlobals88.kHeightAbsFieldError)
                        End If
                    ElseIf i = 7 Then ' Z Value
                        Dim layerWField As IGPParameter = paramvalues.Element(5)
                        Dim pVal As IGPValue = m_gpUtilities.UnpackGPValue(layerWField)
                        Dim zSetting As String = pVal.GetAsText
                        If zSetting = LORBEVANGlobals88.kAbsoluteC_CV Then
                            gpMessages.ReplaceError(i, 2, param.DisplayName & LORBEVANGlobals88.kHeightAbsFieldError)
                        End If
                    Else
                    End If
                End If
            Next i
            ' The messages returned hold InternalValidate's results with this method's
            ' replacements applied at their indexes.
            Return gpMessages

        Catch
            ' Any exception, including one from ExtensionCheck or from a cast above, appends one
            ' error carrying Err.Description to the messages gathered so far.
            gpMessages.AddError(2, LORBEVANGlobals88.et_Validate_ErrorText & Err.Description & ".")
            Return gpMessages

        End Try
    End Function

    ''' <summary>
    ''' Reads all eighteen values by position, applies defaults for blanks, fills a
    ''' NativeMethods.LayerSettings and hands it to bCreateKml. An existing output that may not be
    ''' overwritten, a failed write and an exception each add an error. The spatial-reference,
    ''' offsets and extension checks below end the run without adding any message.
    ''' </summary>
    Private Sub _IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim fc As IFeatureClass = Nothing
        Try
            ' A local m_paramInfo holds the values being executed; the field keeps the parameter
            ' definitions for a later Validate on this instance.
            Dim m_paramInfo As IArray = paramvalues
            ' The input is decoded first because the shape type, fields and spatial reference used
            ' later all come from fc.
            Dim param As IGPParameter = m_paramInfo.Element(0)
            m_val = param.Value
            ' Values coming from model variables arrive as IGPVariable and are unpacked to their
            ' real value; the same pattern repeats for every parameter below.
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            Dim queryFilter As IQueryFilter = Nothing
            ' fc receives the feature class behind the input layer. The query filter is not passed
            ' on, and bCreateKml searches fc with no filter, so the export covers every feature of
            ' the class.
            m_gpUtilities.DecodeFeatureLayer(m_val, fc, queryFilter)

            ' Process: Google Earth File Output
            param = m_paramInfo.Element(1)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            Dim fName As String = m_val.GetAsText

            ' just need to check to make sure that the output GE file doesn't exist before executing)
            Dim envMgr2 As IGeoProcessorSettings
            ' The environment manager is cast to IGeoProcessorSettings only to read the
            ' OverwriteOutput flag.
            envMgr2 = envMgr
            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting. Otherwise Execute adds an error and stops before any other work is
            ' done.
            If m_gpUtilities.Exists(m_val) Then
                Dim bOverwrite As Boolean = envMgr2.OverwriteOutput
                If bOverwrite = True Then
                    message.AddWarning(fName & LORBEVANGlobals88.kParamExists)
                    m_gpUtilities.Delete(m_val)
                Else
                    message.AddError(2, fName & LORBEVANGlobals88.kParamExistsError)
                    Exit Sub
                End If
            End If

            Dim layerName As String = ""
            param = m_paramInfo.Element(2)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            layerName = m_val.GetAsText

            Dim description As String
            param = m_paramInfo.Element(3)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            description = m_val.GetAsText

            Dim layerTrans As Integer
            param = m_paramInfo.Element(4)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            ' Blank transparency, allowed by the domain, fails IsNumeric and becomes 0. A numeric
            ' string such as 40 becomes the integer 40 and is later passed to ColorToHex.
            If IsNumeric(m_val.GetAsText) Then
                layerTrans = CInt(m_val.GetAsText)
            Else
                layerTrans = 0
            End If

            Dim heightFrom As String
            param = m_paramInfo.Element(5)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            heightFrom = m_val.GetAsText

            Dim heightField As String
            param = m_paramInfo.Element(6)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            heightField = m_val.GetAsText

            Dim heightNum As Double
            param = m_paramInfo.Element(7)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            ' Blank or non-numeric text becomes 0. Validate already errors on a blank Z value when
            ' the Z source is kAbsoluteC_CV.
            If IsNumeric(m_val.GetAsText) Then
                heightNum = CDbl(m_val.GetAsText)
            Else
                heightNum = 0
            End If

            Dim heightUnits As String
            param = m_paramInfo.Element(8)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            heightUnits = m_val.GetAsText
            ' Blank units become kFt_CV, so the settings always carry one of the two unit codes.
            If heightUnits = "" Then heightUnits = LORBEVANGlobals88.kFt_CV

            Dim heightSetting As String
            param = m_paramInfo.Element(9)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            heightSetting = m_val.GetAsText
            ' Blank altitude setting becomes kAbsolute_CV, which bCreateKml maps to kAbsolute.
            If heightSetting = "" Then heightSetting = LORBEVANGlobals88.kAbsolute_CV

            Dim bExtrude As Boolean
            param = m_paramInfo.Element(10)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            ' Direct cast to IGPBoolean, relying on index 10 being a GPBoolean parameter.
            Dim gpBoolean1 As IGPBoolean = m_val
            bExtrude = gpBoolean1.Value

            Dim bExLines As String
            param = m_paramInfo.Element(11)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            bExLines = m_val.GetAsText
            ' Blank colours become kBlue_CV for lines and kGray_CV for polygons; both are turned
            ' into RgbColor objects by lcolor1 further down.
            If bExLines = "" Then bExLines = LORBEVANGlobals88.kBlue_CV

            Dim bExPolys As String
            param = m_paramInfo.Element(12)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            bExPolys = m_val.GetAsText
            If bExPolys = "" Then bExPolys = LORBEVANGlobals88.kGray_CV

            Dim eMultiplier As Double
            param = m_paramInfo.Element(13)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            ' A blank multiplier becomes 1, so the polyline and polygon styles always get a size.
            If IsNumeric(m_val.GetAsText) Then
                eMultiplier = CDbl(m_val.GetAsText)
            Else
                eMultiplier = 1
            End If

            Dim bLabel As Boolean
            param = m_paramInfo.Element(14)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            ' Same cast as for index 10; Validate may have packed True here for point layers.
            Dim gpBoolean2 As IGPBoolean = m_val
            bLabel = gpBoolean2.Value

            Dim lColor As String
            param = m_paramInfo.Element(15)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            lColor = m_val.GetAsText
            ' A blank label symbol becomes kDarkGreen_CV, which is among index 15's codes.
            If lColor = "" Then lColor = LORBEVANGlobals88.kDarkGreen_CV

            Dim labelScale As Double
            param = m_paramInfo.Element(16)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            ' A blank label scale becomes 1; it is later the size in the point style.
            If IsNumeric(m_val.GetAsText) Then
                labelScale = CDbl(m_val.GetAsText)
            Else
                labelScale = 1
            End If

            Dim smoothing As Integer
            param = m_paramInfo.Element(17)
            m_val = param.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_gpUtilities.UnpackGPValue(m_val)
            ' Only empty text gets the default of 6. Any other text goes straight to CInt, and a
            ' conversion failure lands in the Catch below.
            If Len(m_val.GetAsText) = 0 Then
                smoothing = 6
            Else
                smoothing = CInt(m_val.GetAsText)
            End If

            ' label collects everything NativeMethods needs to write the layer; bCreateKml
            ' receives it ByRef together with fc, the output name and smoothing.
            Dim label As NativeMethods.LayerSettings
            Dim pRotString As String = ""
            With label
                ' The layer's folder in the KML is named after the feature class alias.
                .layerName = fc.AliasName
                ' layerType becomes one of four shape codes, and any other geometry leaves it
                ' empty. Only the point, polyline and polygon codes get a style entry below.
                If fc.ShapeType = esriGeometryType.esriGeometryPolyline Then
                    pRotString = LORBEVANGlobals88.kPolyline_CV
                ElseIf fc.ShapeType = esriGeometryType.esriGeometryPolygon Then
                    pRotString = LORBEVANGlobals88.kPolygon_CV
                ElseIf fc.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                    pRotString = LORBEVANGlobals88.kMultiPoint_CV
                ElseIf fc.ShapeType = esriGeometryType.esriGeometryPoint Then
                    pRotString = LORBEVANGlobals88.kPoint_CV
                Else
                End If
                .layerType = pRotString

                .layerFC = fc
                Dim pDs As IGeoDataset = fc
                Dim pSpRf As ISpatialReference2 = pDs.SpatialReference
                .spatialReference = pSpRf

                ' The comparison target is the geographic coordinate system with factory code
                ' 4326. Its false origin is set to -180, -90 with 1000000 units per degree, the
                ' same setup bCreateKml uses for each placemark.
                Dim pSRE As ISpatialReferenceFactory = New SpatialReferenceEnvironmentClass
                Dim pGCS As IGeographicCoordinateSystem = pSRE.CreateGeographicCoordinateSystem(4326)
                Dim pSpRf1 As ISpatialReference2 = pGCS
                pSpRf1.SetFalseOriginAndUnits(-180, -90, 1000000)
                ' A missing or unknown coordinate system ends Execute with no output and no
                ' message.
                If pSpRf Is Nothing Then
                    Exit Sub
                ElseIf TypeOf pSpRf Is IUnknownCoordinateSystem Then
                    Exit Sub
                Else
                    ' A matching factory code means no conversion, kNone_CV. If
                    ' NativeMethods.PrjVerify returns False, transformation parameters and their
                    ' direction are fetched and kTransform_CV is used. Otherwise kProject_CV is
                    ' used with no transformation parameters.
                    If pSpRf.FactoryCode = pSpRf1.FactoryCode Then
                        .transParam = Nothing
                        .projectionType = LORBEVANGlobals88.kNone_CV
                    ElseIf Not NativeMethods.PrjVerify(pSpRf, pSpRf1) Then
                        Dim iDir As Integer
                        .transParam = NativeMethods.TransformationAttributes(pSpRf, pSpRf1, iDir)
                        .projectionType = LORBEVANGlobals88.kTransform_CV
                        .transDirection = iDir
                    Else
                        .transParam = Nothing
                        .projectionType = LORBEVANGlobals88.kProject_CV
                    End If
                End If

                Dim shpField As String = fc.ShapeFieldName
                Dim flds As IFields = fc.Fields
                ' The shape field is found by name so its geometry definition can report HasZ; a
                ' layer whose geometry has no Z gives hasZ False.
                Dim aField As IField = flds.Field(flds.FindField(shpField))
                Dim Geo As IGeometryDef = aField.GeometryDef

                'sets the 2.5Z support by the geometrydef HasZ property
                If Geo.HasZ = True Then
                    .hasZ = True
                Else
                    .hasZ = False
                End If

                ' layerFields lists every field except blob, geometry and date fields. numFields
                ' keeps the subset whose type comes before esriFieldTypeString in esriFieldType,
                ' namely small integer, integer, single and double. An object ID field therefore
                ' appears in layerFields but not in numFields.
                .layerFields = New List(Of String)
                .numFields = New List(Of String)
                For p As Integer = 0 To flds.FieldCount - 1
                    Dim fld As IField = flds.Field(p)
                    If Not fld.Type = esriFieldType.esriFieldTypeBlob And _
                     Not fld.Type = esriFieldType.esriFieldTypeGeometry And _
                     Not fld.Type = esriFieldType.esriFieldTypeDate Then
                        .layerFields.Add(fld.Name)
                        If fld.Type < esriFieldType.esriFieldTypeString Then
                            .numFields.Add(fld.Name)
                        End If
                    End If
                Next p
                ' layerNameField holds the description field's name; bCreateKml looks it up in the
                ' fields of the feature class to name each placemark.
                .layerNameField = description
                .layerTransparency = layerTrans
                .layerZFrom = heightFrom
                ' layerZValue carries the fixed Z as text for kAbsoluteC_CV, or the height field
                ' name for kRelativeC_CV, and is left unset for the other two codes. For example,
                ' a Z value of 30 becomes "30", which bCreateKml converts back to 30 with CDbl.
                If heightFrom = LORBEVANGlobals88.kAbsoluteC_CV Then
                    .layerZValue = heightNum.ToString
                ElseIf heightFrom = LORBEVANGlobals88.kRelativeC_CV Then
                    .layerZValue = heightField
                Else

                End If
                .layerZUnits = heightUnits
                .settingAltitude = heightSetting
                .bExtrude = bExtrude

                .bLabel = bLabel
                .labelSymbol = lColor
                .labelScale = labelScale

                ' styleDic always maps kDefault_CV to kProject_CV. Point, polyline and polygon
                ' layers add a kProject_CV entry made of line colour, polygon colour and a size
                ' joined by kComma1. Points take the label scale as size, lines and polygons the
                ' extrusion multiplier, and multipoint layers get only the default entry.
                Dim styleDic As New Dictionary(Of String, String)
                styleDic.Add(LORBEVANGlobals88.kDefault_CV, LORBEVANGlobals88.kProject_CV)
                Dim lineColor As IColor = lcolor1(bExLines)
                Dim polyColor As IColor = lcolor1(bExPolys)
                ' Both colours are encoded with the same transparency value. For example, the
                ' default line colour kBlue_CV reaches ColorToHex as RGB(0, 0, 255) from lcolor1.
                Dim lncol As String = NativeMethods.ColorToHex(lineColor, layerTrans)
                Dim plyCol As String = NativeMethods.ColorToHex(polyColor, layerTrans)
                If pRotString = LORBEVANGlobals88.kPoint_CV Then
                    Dim ptSize As String = CStr(labelScale)
                    styleDic.Add(LORBEVANGlobals88.kProject_CV, lncol & LORBEVANGlobals88.kComma1 & plyCol & LORBEVANGlobals88.kComma1 & ptSize)
                ElseIf pRotString = LORBEVANGlobals88.kPolyline_CV Then
                    Dim lnwd As String = CStr(eMultiplier)
                    styleDic.Add(LORBEVANGlobals88.kProject_CV, lncol & LORBEVANGlobals88.kComma1 & plyCol & LORBEVANGlobals88.kComma1 & lnwd)
                ElseIf pRotString = LORBEVANGlobals88.kPolygon_CV Then
                    Dim lnwd As String = CStr(eMultiplier)
                    styleDic.Add(LORBEVANGlobals88.kProject_CV, lncol & LORBEVANGlobals88.kComma1 & plyCol & LORBEVANGlobals88.kComma1 & lnwd)
                Else
                End If
                .styleDictionary = styleDic

                ' The sum of twice entry 5 of LookupTables.Offsets plus entries 2 and 9 must equal
                ' 10. Otherwise a debug string is written and Execute stops without output or
                ' message.
                If Not (2 * LookupTables.Offsets(5) _
                 + LookupTables.Offsets(2) _
                 + LookupTables.Offsets(9)) = 10 Then
                    Dim bd As Boolean = NativeMethods.WriteDebug(LORBEVANGlobals88.kStringDebug)
                    Exit Sub
                End If

                ' Output is written only while KeyTable reports this extension's id as enabled;
                ' otherwise the same silent stop applies.
                If Not KeyTable.IsEnabled(KeyTable.GetExtensionId()) Then
                    Dim bd As Boolean = NativeMethods.WriteDebug(LORBEVANGlobals88.kStringDebug)
                    Exit Sub
                End If

                ' ErrCode is appended to the error text if bCreateKml returns False.
                Dim ErrCode As String = ""

                ' bCreateKml returns False only when an exception occurs during writing; Execute
                ' then reports one generic error and stops.
                If Not bCreateKml(fc, fName, label, smoothing) Then

                    message.AddError(2, LORBEVANGlobals88.kStringError & ErrCode)
                    Exit Sub
                End If
            End With
        Catch
            ' Exceptions anywhere in Execute, including failed conversions of parameter text and
            ' failed casts, become one error made of kExcept and the description.
            message.AddError(2, LORBEVANGlobals88.kExcept & Err.Description)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes the KML for every feature of pFC to pName or, for KMZ output, to a temporary KML that
    ''' is then zipped into pName. Returns True after a normal finish or a user cancel, and False on
    ''' any exception. The Finally block closes the writer and removes the temporary folder in both
    ''' cases.
    ''' </summary>
    Private Function bCreateKml(ByRef pFC As IFeatureClass, ByVal pName As String, ByRef kmlSettings As NativeMethods.LayerSettings, ByVal smooth As Integer) As Boolean
        Dim filePath As String = String.Empty
        Dim writer As XmlTextWriter = Nothing
        Try

            ' KMZ handling is chosen by the last three characters, upper-cased, compared with
            ' LORBEVANGlobals88.extKMZ.
            Dim typeName As String = UCase(Right(pName, 3))
            Dim outPath As String

            ' This bit of code sets the output location depending on whether a KMZ was selected as the 
            '  output file. It treats KMZ files differently than KML files.
            If typeName = LORBEVANGlobals88.extKMZ Then
                ' The temporary folder name is the output file name without its last four
                ' characters. For roads.kmz the base is roads; if that folder and roads1 both
                ' exist, the loop settles on roads2 and creates it, so folders left from earlier
                ' runs are never reused.
                Dim fPath As String = TempPathResolver.GetTempPath()
                Dim fInfo As FileInfo = My.Computer.FileSystem.GetFileInfo(pName)
                filePath = fPath & ET.Catalog.kStringFolder & Left(fInfo.Name, Len(fInfo.Name) - 4)
                Dim ctr As Integer = 1
                If My.Computer.FileSystem.DirectoryExists(filePath) Then
                    Dim dictest As String
                    dictest = filePath & ctr.ToString
                    While My.Computer.FileSystem.DirectoryExists(dictest)
                        ctr += 1
                        dictest = filePath & ctr.ToString
                    End While
                    My.Computer.FileSystem.CreateDirectory(dictest)
                    filePath = dictest
                Else
                    My.Computer.FileSystem.CreateDirectory(filePath)
                End If
                ' outPath is the folder path with ET.Catalog.extKML appended; it is both the
                ' writer's target and the file added to the archive.
                outPath = filePath & ET.Catalog.extKML
            Else
                outPath = pName
            End If

            ' A separate geographic reference with factory code 4326, and the same false origin
            ' and units as in Execute, is passed to NativeMethods.Placemark for every feature.
            Dim pSRE2 As ISpatialReferenceFactory = New SpatialReferenceEnvironmentClass
            Dim pGCS2 As IGeographicCoordinateSystem = pSRE2.CreateGeographicCoordinateSystem(4326)
            Dim pSpRf2 As ISpatialReference2 = pGCS2
            pSpRf2.SetFalseOriginAndUnits(-180, -90, 1000000)

            ' The CheckTime of 10 throttles how often Continue polls for a cancel. The dialog
            ' built on this tracker shows progress and offers a Cancel button.
            Dim pTracker As ESRI.ArcGIS.esriSystem.ITrackCancel = New ESRI.ArcGIS.Display.CancelTracker
            pTracker.CheckTime = 10
            Dim pProgDialogFact As ESRI.ArcGIS.Framework.IProgressDialogFactory = _
                     New ProgressDialogFactory
            Dim pProgDialog As IProgressDialog2 = pProgDialogFact.Create(pTracker, 0)
            With pProgDialog
                .CancelEnabled = True
                .Title = LORBEVANGlobals88.kCreatingGE
                .Description = ET.kCreatingKML
                .Animation = esriProgressAnimationTypes.esriProgressSpiral
            End With

            Dim bSuccess As Boolean = True

            ' The writer emits indented UTF-8 to outPath, replacing any file already there. The
            ' root element carries the namespace attribute, and the document opens with a name, an
            ' open flag and a description taken from constants.
            writer = New XmlTextWriter(outPath, System.Text.Encoding.UTF8)
            writer.Formatting = System.Xml.Formatting.Indented
            writer.WriteStartDocument()
            'Write the KML
            writer.WriteStartElement(LORBEVANGlobals88.kKML)
            writer.WriteAttributeString(LORBEVANGlobals88.kXmlns, LORBEVANGlobals88.kKmlUrlWns)
            writer.WriteStartElement(LORBEVANGlobals88.kDocument)
            writer.WriteElementString(LORBEVANGlobals88.kName1, LORBEVANGlobals88.kDocumentName)
            writer.WriteElementString(LORBEVANGlobals88.kOpen, LORBEVANGlobals88.kExtrudeTrue)
            writer.WriteElementString(LORBEVANGlobals88.kDescription, LORBEVANGlobals88.kCreatedByNorlaTros)
            'Add in the Styles
            Dim styles As Dictionary(Of String, String) = NativeMethods.CreateStyleTable()
            NativeMethods.KmlStyles(kmlSettings, writer, styles)
            NativeMethods.KmlGroups(kmlSettings, writer)
            'create string vars & numbers to hold subgrpnm & heightoffset defaults.
            Dim sheight As Double = 0
            Dim heightoff As String = LORBEVANGlobals88.k0  ' default
            Dim tmpsnm As String = LORBEVANGlobals88.k0  'default
            Dim altSetting As String = String.Empty
            ' sheight is the fixed Z only for kAbsoluteC_CV, parsed back from the text Execute
            ' stored; otherwise it stays 0.
            If kmlSettings.layerZFrom = LORBEVANGlobals88.kAbsoluteC_CV Then
                sheight = CDbl(kmlSettings.layerZValue)
            End If
            ' For any Z source except kGroundC_CV, kAbsolute_CV selects kAbsolute and
            ' kRelativeToGround_CV selects kRelativeToGround, with heightoff set to kExtrudeTrue
            ' when extruding. Any other setting, and kGroundC_CV itself, selects
            ' kRelativeToSeaFloor and sets tmpsnm to kExtrudeTrue instead.
            If kmlSettings.layerZFrom <> LORBEVANGlobals88.kGroundC_CV Then
                If kmlSettings.settingAltitude = LORBEVANGlobals88.kAbsolute_CV Then
                    altSetting = LORBEVANGlobals88.kAbsolute
                    If kmlSettings.bExtrude Then
                        heightoff = LORBEVANGlobals88.kExtrudeTrue
                    End If
                ElseIf kmlSettings.settingAltitude = LORBEVANGlobals88.kRelativeToGround_CV Then
                    altSetting = LORBEVANGlobals88.kRelativeToGround
                    If kmlSettings.bExtrude Then
                        heightoff = LORBEVANGlobals88.kExtrudeTrue
                    End If
                Else
                    altSetting = LORBEVANGlobals88.kRelativeToSeaFloor
                    tmpsnm = LORBEVANGlobals88.kExtrudeTrue
                End If
            Else
                altSetting = LORBEVANGlobals88.kRelativeToSeaFloor
                tmpsnm = LORBEVANGlobals88.kExtrudeTrue
            End If

            Dim icount As Integer = 0
            Dim ipFeatCursor As IFeatureCursor = Nothing
            ' A non-recycling cursor over all features with no filter. FeatureCount, also with no
            ' filter, sets the progress maximum so the bar fills when the last feature is done.
            ipFeatCursor = pFC.Search(Nothing, False)
            ' Every placemark is written inside this one element, named after the layer and with
            ' its open flag set to k0.
            writer.WriteStartElement(LORBEVANGlobals88.kpmT)
            writer.WriteElementString(LORBEVANGlobals88.kName1, kmlSettings.layerName)
            writer.WriteElementString(LORBEVANGlobals88.kOpen, LORBEVANGlobals88.k0)
            Dim kmlFeatNum As Integer = pFC.FeatureCount(Nothing)
            Dim pStep As ESRI.ArcGIS.esriSystem.IStepProgressor
            pStep = pProgDialog
            pStep.MinRange = 0
            pStep.MaxRange = kmlFeatNum
            pStep.StepValue = 1
            ' Each placemark is named by its feature's value of the chosen name field; without one, by the layer.
            Dim fName As String = pFC.AliasName, iNameField As Integer = pFC.FindField(If(kmlSettings.layerNameField, ""))
            Dim pInGeofeat As IFeature = ipFeatCursor.NextFeature
            Do Until pInGeofeat Is Nothing
                'Update dialog
                pStep.Message = icount & LORBEVANGlobals88.kOf & kmlFeatNum & LORBEVANGlobals88.kFeaturesProcessed
                '!! check is user want to stop
                bSuccess = pTracker.Continue
                ' The progressor steps before the cancel result is acted on, so a cancelled run
                ' still advances the bar once. The message counts features already finished, so
                ' the third feature shows 2 followed by kOf and the total.
                pStep.Step()
                If Not bSuccess Then Exit Do

                ' The name field's value goes through Convert.ToString, which turns DBNull into an
                ' empty string. When FindField returned -1, every placemark takes the alias
                ' instead.
                NativeMethods.Placemark(pInGeofeat, kmlSettings, writer, smooth, _
                      sheight, altSetting, heightoff, tmpsnm, If(iNameField >= 0, Convert.ToString(pInGeofeat.Value(iNameField)), fName), pSpRf2)
                pInGeofeat = ipFeatCursor.NextFeature
                icount += 1
            Loop
            'close placemarks tag
            writer.WriteEndElement()
            'close document tag
            writer.WriteEndElement()
            ' Flush and Close run before zipping, so the archive receives the complete file.
            writer.Flush()
            writer.Close()

            ' For KMZ output the temporary KML is zipped into pName and its folder deleted. The
            ' Finally block repeats the deletion only if the folder still exists, which covers
            ' exceptions thrown before this point.
            If typeName = LORBEVANGlobals88.extKMZ Then
                Dim zip As ESRI.ArcGIS.esriSystem.IZipArchive = New ESRI.ArcGIS.esriSystem.ZipArchive
                zip.CreateArchive(pName)
                zip.AddFile(outPath)
                zip.CloseArchive()
                'Delete the temporary folder
                My.Computer.FileSystem.DeleteDirectory(filePath, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            ' The progress dialog is hidden once the file, or the archive, is complete.
            pProgDialog.HideDialog()
            Return True

        Catch
            ' Any exception, whether from creating the file, the cursor, NativeMethods or the
            ' archive, yields False for Execute to report.
            Return False
        Finally
            ' Closing again here covers the exception path, where the writer may still be open
            ' when the Catch returns.
            If writer IsNot Nothing Then writer.Close()
            If filePath <> String.Empty AndAlso My.Computer.FileSystem.DirectoryExists(filePath) Then
                My.Computer.FileSystem.DeleteDirectory(filePath, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Maps a colour code from the index 11 and 12 domains to an RgbColor; a code with no branch
    ''' gets the same gray as kGray_CV. The VB RGB function puts red in the low byte, so kRed_CV
    ''' gives 255 and kBlue_CV gives 255 * 65536 = 16711680.
    ''' </summary>
    Private Function lcolor1(ByVal col As String) As IColor
        Dim tcolor As IColor = New RgbColor
        If col = LORBEVANGlobals88.kWhite_CV Then
            tcolor.RGB = RGB(255, 255, 255)
        ElseIf col = LORBEVANGlobals88.kRed_CV Then
            tcolor.RGB = RGB(255, 0, 0)
        ElseIf col = LORBEVANGlobals88.kGreen_CV Then
            tcolor.RGB = RGB(0, 255, 0)
        ElseIf col = LORBEVANGlobals88.kBlue_CV Then
            tcolor.RGB = RGB(0, 0, 255)
        ElseIf col = LORBEVANGlobals88.kCyan_CV Then
            tcolor.RGB = RGB(0, 255, 255)
        ElseIf col = LORBEVANGlobals88.kMagenta_CV Then
            tcolor.RGB = RGB(255, 0, 255)
        ElseIf col = LORBEVANGlobals88.kYellow_CV Then
            tcolor.RGB = RGB(255, 255, 0)
        ElseIf col = LORBEVANGlobals88.kBlack_CV Then
            tcolor.RGB = RGB(0, 0, 0)
        ElseIf col = LORBEVANGlobals88.kGray_CV Then
            tcolor.RGB = RGB(128, 128, 128)
        Else  ' gray
            tcolor.RGB = RGB(128, 128, 128)
        End If
        Return tcolor
    End Function

End Class
End Namespace
