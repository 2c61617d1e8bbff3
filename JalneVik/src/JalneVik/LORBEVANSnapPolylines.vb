' Defines a geoprocessing tool that takes a polyline feature layer, a second feature layer, a
' non-negative tolerance, one of three coded strings and three optional flags, and passes them to
' PolygonSnapper.SnapPolylines to write a new feature class. The framework reads ParameterInfo to
' get the eight parameter definitions, calls Validate as values change, and then calls Execute.
' Validate builds the output's schema from the input layer's cloned fields and checks that the two
' layers' spatial references match. Execute unpacks each value in the same index order, runs a
' table check and a key check, deletes an existing output only when overwriting is on, and records
' progress through DialogHelper.SaveSetting.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports System.Management
Imports System.Windows.Forms
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction, through which the framework asks for parameters, validation and
''' execution, and IGPToolBackground, which reports whether the tool may run in the background.
''' </summary>
Public Class LORBEVANSnapPolylines
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value; Validate and Execute
    ''' overwrite it for every parameter, so its content between calls carries no meaning.
    ''' </summary>
    Private paraValue As IGPValue
    ''' <summary>
    ''' Parameter definitions built by Validate from ParameterInfo on its first call and reused
    ''' afterwards, so every later validation compares values against the same definition objects.
    ''' </summary>
    Private paraArray As IArray
    ''' <summary>
    ''' Shared helper for unpacking values, decoding layers and data elements, existence checks and
    ''' deleting outputs.
    ''' </summary>
    Private gp As GPUtilities = New GPUtilitiesClass

#Region "Tool Background"

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The Set accessor discards writes, so the answer is whatever
            ' NativeMethods.SetForBackgroundTool returns each time the property is read.
            Return NativeMethods.SetForBackgroundTool()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

#End Region

#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetResourcesEnglish(23054)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.QueryAllDesktopTools(59), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1119
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource text is appended directly to the application directory path, with no
            ' separator inserted here.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetResourcesEnglish(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetResourcesEnglish(188185)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetResourcesEnglish(3914)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework use its default tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.IsLicensed.
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Builds eight parameters in a fixed order; Validate and Execute read them by index 0
            ' to 7, so reordering or inserting one here changes what every index means there. Any
            ' exception returns Nothing instead of a partial array.
            Try
                Dim [paramArray] As IArray = New ArrayClass
                Dim gpparam As IGPParameterEdit
                Dim featClassDom As IGPFeatureClassDomain
                Dim CodedDomain As IGPCodedValueDomain

                '0
                gpparam = New GPParameterClass
                ' Set Data type to Feature Layer
                featClassDom = New GPFeatureClassDomainClass
                ' Only Line layer
                featClassDom.AddType(esriGeometryType.esriGeometryPolyline)
                ' The feature class domain limits index 0 to polyline layers.
                gpparam.DataType = New GPFeatureLayerType
                gpparam.Domain = featClassDom

                gpparam.Value = New GPFeatureLayer
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                ' Parameter is required for the script to execute.
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(153949)
                gpparam.Name = ResourceLoader.GetResourcesEnglish(153976)
                gpparam.Enabled = True
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(gpparam)

                '1
                gpparam = New GPParameterClass
                ' Index 1 has no domain, so any geometry type is accepted; Execute later disables
                ' edge snapping unless this layer is an area feature.
                gpparam.DataType = New GPFeatureLayerType
                gpparam.Value = New GPFeatureLayer
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(177355)
                gpparam.Enabled = True
                gpparam.Name = ResourceLoader.GetResourcesEnglish(177390)
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(gpparam)

                '2
                gpparam = New GPParameterClass
                ' Output feature class whose fields and shape type Validate fills in from the
                ' input layer.
                gpparam.DataType = New DEFeatureClassType
                gpparam.Value = New DEFeatureClass
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(154003)
                gpparam.Name = ResourceLoader.GetResourcesEnglish(154044)
                gpparam.Enabled = True
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(gpparam)

                '3
                gpparam = New GPParameterClass()
                ' Tolerance; Validate rejects negative values but accepts zero.
                gpparam.DataType = New GPDoubleType
                gpparam.Value = New GPDouble
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(180283)
                gpparam.Enabled = True
                gpparam.Name = ResourceLoader.GetResourcesEnglish(180312)
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(gpparam)

                '4
                gpparam = New GPParameterClass()
                gpparam.DataType = New GPStringType
                gpparam.Value = New GPString
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(185617)
                gpparam.Enabled = True
                gpparam.Name = ResourceLoader.GetResourcesEnglish(185636)
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each of the three codes uses the same resource string for both its code and its
                ' name.
                CodedDomain = New GPCodedValueDomain
                CodedDomain.AddStringCode(ResourceLoader.GetResourcesEnglish(54558), ResourceLoader.GetResourcesEnglish(54558))
                CodedDomain.AddStringCode(ResourceLoader.GetResourcesEnglish(54356), ResourceLoader.GetResourcesEnglish(54356))
                CodedDomain.AddStringCode(ResourceLoader.GetResourcesEnglish(59467), ResourceLoader.GetResourcesEnglish(59467))
                gpparam.Domain = CodedDomain
                [paramArray].Add(gpparam)

                '5
                gpparam = New GPParameterClass()
                gpparam.DataType = New GPBooleanType
                gpparam.Value = New GPBoolean
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(180341)
                gpparam.Enabled = True
                gpparam.Name = ResourceLoader.GetResourcesEnglish(180374)
                ' Indices 5 to 7 are optional booleans, read by Execute as IgnorePseudos,
                ' IgnoreJunctions and Snap2Edge.
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(gpparam)

                '6
                gpparam = New GPParameterClass()
                gpparam.DataType = New GPBooleanType
                gpparam.Value = New GPBoolean
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(180401)
                gpparam.Enabled = True
                gpparam.Name = ResourceLoader.GetResourcesEnglish(180432)
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(gpparam)

                '7
                gpparam = New GPParameterClass()
                gpparam.DataType = New GPBooleanType
                gpparam.Value = New GPBoolean
                gpparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpparam.DisplayName = ResourceLoader.GetResourcesEnglish(180457)
                gpparam.Enabled = True
                gpparam.Name = ResourceLoader.GetResourcesEnglish(180496)
                gpparam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(gpparam)

                Return [paramArray]
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard validation first, then adds tool-specific checks per parameter
    ''' index and rewrites the output value with a derived schema. Messages are indexed like the
    ''' parameters, so ReplaceError(ii, 2, ...) attaches an error with code 2 to the parameter at
    ''' ii.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim inputLayer As IFeatureClass = Nothing
        Dim msgArray As IGPMessages = New GPMessagesClass
        Dim aoi As IFeatureClass = Nothing

        Try
            Call NativeMethods.CheckEnvironment()
            ' ParameterInfo is built only once and cached in the field for all later validations.
            If paraArray Is Nothing Then paraArray = IGPFunction_ParameterInfo
            ' InternalValidate returns one message per parameter, which the loop below refines;
            ' the loop runs over paraArray.Count, so paramvalues must hold at least that many
            ' elements.
            msgArray = gp.InternalValidate(paraArray, paramvalues, updateValues, True, envMgr)

            Dim ii As Integer
            For ii = 0 To paraArray.Count - 1

                Dim param As IGPParameter = paraArray.Element(ii)
                Dim var As IGPParameter = paramvalues.Element(ii)
                ' Unpacking turns a variable into its underlying value before the checks.
                paraValue = gp.UnpackGPValue(var)

                Dim paramMessage As IGPMessage = msgArray.GetMessage(ii)

                ' Empty values get no extra checks; a missing required value is left to
                ' InternalValidate's messages.
                If Not paraValue.IsEmpty() Then
                    ' Index 0 is decoded into inputLayer only when its data exists; because the
                    ' loop visits 0 before 1, the spatial reference check below can use it.
                    If ii = 0 Then
                        If gp.Exists(paraValue) Then
                            Dim dataSource As String = paraValue.GetAsText
                            If dataSource.Contains(ResourceLoader.GetResourcesEnglish(53818)) Then dataSource = PathNormalizer.RemovePrefix(dataSource)
                            Call gp.DecodeFeatureLayer(paraValue, inputLayer, Nothing)
                        End If

                    ElseIf ii = 1 Then
                        If gp.Exists(paraValue) Then
                            Dim aoi2 As String = paraValue.GetAsText
                            If aoi2.Contains(ResourceLoader.GetResourcesEnglish(53818)) Then aoi2 = PathNormalizer.RemovePrefix(aoi2)
                            Call gp.DecodeFeatureLayer(paraValue, aoi, Nothing)
                            ' If index 0 was empty or missing, inputLayer stays Nothing and the
                            ' spatial reference comparison is skipped.
                            If inputLayer IsNot Nothing Then
                                Dim aoiD As IGeoDataset = inputLayer
                                Dim spRefAoi As ISpatialReference = aoiD.SpatialReference
                                Dim inputLayerD As IGeoDataset = aoi
                                Dim spRefInp As ISpatialReference = inputLayerD.SpatialReference
                                If Not NativeMethods.CheckIfSameSpatialReference(spRefAoi, spRefInp) Then msgArray.ReplaceError(ii, 2, ResourceLoader.GetResourcesEnglish(153277))
                            End If
                        End If
                    ElseIf ii = 2 Then
                        ' For the output, the file name taken from its path decides how the schema
                        ' is derived; an empty name leaves the output value untouched.
                        Dim dataSource As String = paraValue.GetAsText
                        If dataSource.Contains(ResourceLoader.GetResourcesEnglish(53818)) Then dataSource = PathNormalizer.RemovePrefix(dataSource)

                        Dim fileName As String = FieldHelper.QueryFileNameWithExtension(dataSource)
                        If fileName <> String.Empty Then
                            Dim inputVariable As IGPParameter = paramvalues.Element(0)
                            Dim inputValue As IGPValue = gp.UnpackGPValue(inputVariable)
                            ' The schema source is the input layer at index 0 read as a data
                            ' element; if it cannot be decoded, Exit For ends the loop, so indices
                            ' 3 and later get no tool-specific checks in this call.
                            Dim detTO As IDETable = gp.DecodeDETable(inputValue)
                            If detTO Is Nothing Then Exit For
                            Dim detFO As IDEFeatureClass = detTO
                            Dim fieldsTO As IFieldsEdit = detTO.Fields
                            ' The fields are cloned so that adding a field to the output schema
                            ' does not alter the input's data element.
                            Dim clone As IClone = fieldsTO
                            Dim cloneFieldsTO As IFieldsEdit = clone.Clone()
                            Dim altFields As IFields = Nothing
                            ' One resource name routes to OpenExcel, two others to a text-file
                            ' check followed by OpenTextWriteCSV; any other name adds an error to
                            ' the output, leaves altFields Nothing, and still builds the schema
                            ' from the cloned input fields.
                            If fileName = ResourceLoader.GetResourcesEnglish(62093) Then
                                altFields = FieldHelper.OpenExcel(cloneFieldsTO, Nothing)
                            ElseIf fileName = ResourceLoader.GetResourcesEnglish(66182) Or fileName = ResourceLoader.GetResourcesEnglish(62112) Then
                                Dim check As Boolean = True
                                ' When OpenTextFile returns True but clears check, the output gets
                                ' an error and the loop stops before the schema is written back.
                                If FieldHelper.OpenTextFile(dataSource, check) = True Then
                                    If check = False Then
                                        msgArray.ReplaceError(ii, 2, param.DisplayName & ResourceLoader.GetResourcesEnglish(155214))
                                        Exit For
                                    End If
                                End If
                                altFields = FieldHelper.OpenTextWriteCSV(cloneFieldsTO)
                            Else
                                msgArray.ReplaceError(2, 2, param.DisplayName & ResourceLoader.GetResourcesEnglish(155366))
                            End If
                            ' A helper result replaces the cloned fields only when one was
                            ' produced.
                            If Not altFields Is Nothing Then cloneFieldsTO = altFields
                            ' The integer field is added only when FindField returns -1, so
                            ' repeated validation never adds it twice.
                            Dim indexName As Long = cloneFieldsTO.FindField(ResourceLoader.GetResourcesEnglish(64580))
                            If indexName = -1 Then
                                Dim nameField As IFieldEdit = New FieldClass()
                                nameField.Name = ResourceLoader.GetResourcesEnglish(64580)
                                nameField.Type_2 = esriFieldType.esriFieldTypeInteger
                                cloneFieldsTO.AddField(nameField)
                            End If
                            ' The output value is cloned, given the input's shape type and the
                            ' derived fields, then packed back into the incoming value var, so the
                            ' framework sees the new schema rather than the cached definition.
                            Dim cfc As IClone = paraValue
                            Dim cl As IGPValue = cfc.Clone
                            Dim newPolylineFC As IDEFeatureClass = cl
                            newPolylineFC.ShapeType = detFO.ShapeType
                            Dim newPoFC As IDETable = newPolylineFC
                            newPoFC.Fields = cloneFieldsTO
                            cl = newPoFC
                            gp.PackGPValue(cl, var)
                        End If
                    ElseIf ii = 3 Then
                        ' GetAsText is compared with 0 through Visual Basic's implicit conversion,
                        ' so text such as -0.5 raises the error while 0 passes.
                        If paraValue.GetAsText() < 0 Then msgArray.ReplaceError(ii, 2, param.DisplayName & ResourceLoader.GetResourcesEnglish(153445))
                    ElseIf ii = 4 Then
                    ElseIf ii = 5 Then
                    ElseIf ii = 6 Then
                    End If
                End If
            Next
            Return msgArray
        Catch ex As Exception
            ' Any exception adds one error with code 2, wrapping Err.Description in two resource
            ' strings, and still returns the messages gathered before the failure.
            msgArray.AddError(2, ResourceLoader.GetResourcesEnglish(153516) & Err.Description & ResourceLoader.GetResourcesEnglish(153523))
            Return msgArray
        End Try
    End Function

    ''' <summary>
    ''' Reads the values in the order ParameterInfo defines them, runs two checks that can end the
    ''' run without any message, and then hands everything to PolygonSnapper.SnapPolylines. Each
    ''' value is unpacked when it arrives as a variable, so variables and direct values are handled
    ''' alike.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inputLayer As IFeatureClass = Nothing
        Dim aoi As IFeatureClass = Nothing
        Dim bSettingSaved As Boolean = False
        Try
            Dim pval As IGPParameter
            Dim pbool As IGPBoolean
            ' Keep the parameter values locally so the cached definitions stay intact
            Dim paraArray As IArray = paramvalues

            ' Obtain the global variables of the function. GPValue objects that represent the values of the tool parameters
            pval = paraArray.Element(0)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            ' DecodeFeatureLayer fills inputLayer through its by-reference argument; the same
            ' happens for aoi below.
            gp.DecodeFeatureLayer(paraValue, inputLayer, Nothing)

            pval = paraArray.Element(1)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            gp.DecodeFeatureLayer(paraValue, aoi, Nothing)

            pval = paraArray.Element(2)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            Dim outputName As String = paraValue.GetAsText

            ' The environment manager is read as IGeoProcessorSettings only to learn whether
            ' overwriting outputs is allowed.
            Dim gpSettings As IGeoProcessorSettings = envMgr

            ' An existing output is deleted when overwrite is enabled, once the checks below have
            ' passed. Otherwise an error is added for the output name and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' When overwriting is off, the run ends here, before the tolerance or any later
            ' parameter is read.
            If gp.Exists(paraValue) Then
                If gpSettings.OverwriteOutput Then
                    pOutVal = paraValue
                Else
                    message.AddError(2, outputName & ResourceLoader.GetResourcesEnglish(153605))
                    Exit Sub
                End If
            End If

            pval = paraArray.Element(3)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            ' The text is converted by Visual Basic's implicit string-to-Double conversion.
            Dim Tolerance As Double = paraValue.GetAsText

            pval = paraArray.Element(4)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            Dim MeasurementBase As String = paraValue.GetAsText

            Dim BuildingCheck As Boolean
            Dim Shape As String
            ' The lower-cased choice sets two values: a match with resource 59587 gives
            ' BuildingCheck True and Shape 54356; a match with 59600 gives False and 54356;
            ' anything else gives False and 54558. Both Shape strings are among the coded values
            ' offered at index 4.
            If LCase(MeasurementBase) = ResourceLoader.GetResourcesEnglish(59587) Then
                BuildingCheck = True
                Shape = ResourceLoader.GetResourcesEnglish(54356)
            ElseIf LCase(MeasurementBase) = ResourceLoader.GetResourcesEnglish(59600) Then
                BuildingCheck = False
                Shape = ResourceLoader.GetResourcesEnglish(54356)
            Else
                BuildingCheck = False
                Shape = ResourceLoader.GetResourcesEnglish(54558)
            End If

            pval = paraArray.Element(5)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            ' The cast requires the unpacked value to be a GPBoolean; any other type raises an
            ' exception, which the Catch reports.
            pbool = paraValue
            Dim IgnorePseudos As Boolean = pbool.Value

            pval = paraArray.Element(6)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            pbool = paraValue
            Dim IgnoreJunctions As Boolean = pbool.Value

            pval = paraArray.Element(7)
            paraValue = pval.Value
            If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
            pbool = paraValue
            Dim Snap2Edge As Boolean = pbool.Value
            ' Whatever the user chose, edge snapping is turned off unless
            ' NativeMethods.CheckIfAreaFeature accepts the second layer.
            If NativeMethods.CheckIfAreaFeature(aoi) = False Then
                Snap2Edge = False
            End If

            ' If this sum of LookupTables.Offsets entries is not 10, a log entry is written and
            ' the tool returns without adding any message, so the run ends with no error reported.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.WriteLogFile(ResourceLoader.GetResourcesEnglish(148))
                Exit Sub
            End If
            ' The stored key is read and validated; a failure is handled the same way, with a log
            ' entry and no message.
            If Not KeyTable.ValidateKey(KeyTable.ReadKey()) Then
                NativeMethods.WriteLogFile(ResourceLoader.GetResourcesEnglish(148))
                Exit Sub
            End If

            ' An existing output is deleted only here, after both checks have passed, and a
            ' warning naming it is added first.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputName & ResourceLoader.GetResourcesEnglish(153542))
                gp.Delete(pOutVal)
            End If

            ' Appended to the failure message after the tool name.
            Dim sMessageEnd As String = ResourceLoader.GetResourcesEnglish(155425)
            Dim toolname As String = IGPFunction_DisplayName
            ' bSettingSaved records that this first setting was written, so the Catch knows
            ' whether to reset the 54036 setting.
            DialogHelper.SaveSetting(ResourceLoader.GetResourcesEnglish(155480), toolname, True)
            bSettingSaved = True
            ' SnapPolylines returns the resulting feature class, or Nothing, which is treated as
            ' failure.
            Dim CHK As IFeatureClass = PolygonSnapper.SnapPolylines(inputLayer, aoi, outputName, Tolerance, IgnorePseudos, IgnoreJunctions, BuildingCheck, Shape, Snap2Edge)

            ' Both branches reset the 54036 setting with an empty value and False; they differ
            ' only in which setting receives the tool name, and only failure adds an error.
            If CHK Is Nothing Then
                message.AddError(2, ResourceLoader.GetResourcesEnglish(153836) & toolname & sMessageEnd)
                DialogHelper.SaveSetting(ResourceLoader.GetResourcesEnglish(54021), toolname, True)
                DialogHelper.SaveSetting(ResourceLoader.GetResourcesEnglish(54036), "", False)
            Else
                DialogHelper.SaveSetting(ResourceLoader.GetResourcesEnglish(54127), toolname, True)
                DialogHelper.SaveSetting(ResourceLoader.GetResourcesEnglish(54036), "", False)
            End If
        Catch ex As Exception
            ' The 54036 reset runs only when the start setting was written, so an exception while
            ' reading parameters leaves settings untouched.
            message.AddError(2, ResourceLoader.GetResourcesEnglish(158571) & Err.Description)
            If bSettingSaved Then DialogHelper.SaveSetting(ResourceLoader.GetResourcesEnglish(54036), "", False)
        End Try
    End Sub

#End Region

End Class
End Namespace
