' Defines a geoprocessing tool that turns a polygon feature layer into a new polyline feature
' class. ParameterInfo declares two parameters: an input feature layer limited to polygons and an
' output feature class. Validate runs the standard internal validation and then, when the output
' path has a recognised extension, builds the output schema from the input's fields and packs it
' back into the output parameter. Execute decodes both parameters, applies the overwrite setting
' and licence checks, deletes an existing output only after those checks pass, and then calls
' FeatureClassBuilder2.ConvertPolygonToPolyline while reporting status through DialogHelper.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports System.Reflection
Imports ESRI.ArcGIS.ADF

Imports System.Text
Imports System.Xml

Imports System.Data.OleDb

Imports ESRI.ArcGIS.DataSourcesGDB
Imports ETGWCommonApp
Imports App

Namespace JalneVik
Public Class LORBEVANPolygonToPolyline
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each method overwrites it before reading it,
    ''' so it carries nothing between calls.
    ''' </summary>
    Private pGpValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on first use from ParameterInfo; their order must
    ''' match the order of the values passed to Validate.
    ''' </summary>
    Private pParamArray As IArray
    Private pGpUtilities As GPUtilities = New GPUtilitiesClass ' For validating


    ''' <summary>
    ''' The setter ignores its value, so the result always comes from
    ''' NativeMethods.IsBackgroundAllowed.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property


    ''' <summary>
    ''' Also used by Execute as the dataset label in status lines and error text.
    ''' </summary>
    Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(12370) 'Convert Polygon(s) to Polyline(s)
        End Get
    End Property


    Private ReadOnly Property FullName As IName Implements IGPFunction.FullName
        Get
            Dim totalAssamblyIndex As Integer = 14
            Return NameFactory.CreateFunctionName(totalAssamblyIndex)
        End Get
    End Property


    Private ReadOnly Property HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1025
        End Get
    End Property

    Private ReadOnly Property HelpFile As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195) 'IgpPolygonToPolylineHelp.htm
        End Get
    End Property

    Private ReadOnly Property MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(163023) ' ConvertPolygonsToPolygon.xml
        End Get
    End Property


    Private ReadOnly Property Name As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2491) 'Polygon_to_Polyline
        End Get
    End Property


    Private ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            DialogCLSID = Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        GetRenderer = Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds two parameters in a fixed order: index 0 is the required polygon input layer and
    ''' index 1 is the required output feature class. Validate relies on this order. If construction
    ''' throws, the property returns Nothing, and Validate's Count call then fails into its own
    ''' Catch.
    ''' </summary>
    Private ReadOnly Property ParameterInfo As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim sParamArray As IArray
                sParamArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPParameterEdit As IGPParameterEdit
                Dim pGPFeatureClassDomain As IGPFeatureClassDomain

                pGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' The domain accepts polygon geometry only, so the internal validation rejects
                ' other feature types for the input.
                pGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)

                pGPParameterEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pGPParameterEdit.Domain = pGPFeatureClassDomain

                pGPParameterEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                pGPParameterEdit.DisplayName = ResourceLoader.GetString(153949) 'Input Features
                pGPParameterEdit.Name = ResourceLoader.GetString(153976) 'Input_Features
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                sParamArray.Add(pGPParameterEdit)

                pGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParameterEdit.DataType = New DEFeatureClassType
                pGPParameterEdit.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput

                pGPParameterEdit.DisplayName = ResourceLoader.GetString(154003) 'Output Feature Class
                pGPParameterEdit.Enabled = True

                pGPParameterEdit.Name = ResourceLoader.GetString(154044) 'Output_Feature_Class
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                sParamArray.Add(pGPParameterEdit)

                ParameterInfo = sParamArray
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Delegates the basic checks to InternalValidate, then walks the parameters by index. For
    ''' index 0 nothing is changed. For index 1, when the output text has a non-empty extension, the
    ''' input's fields are cloned, converted to shapefile or geodatabase rules, and given a
    ''' TargetFID integer field. The output value is then cloned, set to polyline geometry, given
    ''' those fields, and packed back into the output parameter.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iErrorCount As Integer
        Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim gpParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim gpMessages As IGPMessages = New GPMessagesClass
        Dim gpMessage As ESRI.ArcGIS.Geodatabase.IGPMessage


        Try
            NativeMethods.EnsureInitialized()

            ' Fills the cache once per instance; later calls reuse the same definitions.
            If pParamArray Is Nothing Then pParamArray = ParameterInfo

            'Get the base message from the internal validation
            gpMessages = pGpUtilities.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)

            ' The loop index is both the parameter position and the index of that parameter's
            ' message in gpMessages.
            For iErrorCount = 0 To pParamArray.Count - 1
                parameter = pParamArray.Element(iErrorCount)
                gpParameter = paramvalues.Element(iErrorCount)
                pGpValue = pGpUtilities.UnpackGPValue(gpParameter)
                'This is the output GPMessage collection used to return through this validate method
                gpMessage = gpMessages.GetMessage(iErrorCount)

                If Not (pGpValue.IsEmpty()) Then
                    If iErrorCount = 0 Then
                        If pGpUtilities.Exists(pGpValue) Then
                            Dim tmpStr As String
                            tmpStr = pGpValue.GetAsText()
                            If tmpStr.Contains(ResourceLoader.GetString(53818)) Then tmpStr = PathNormalizer.Normalize(tmpStr)
                        End If
                    ElseIf iErrorCount = 1 Then
                        Dim Str As String
                        Str = pGpValue.GetAsText()
                        If Str.Contains(ResourceLoader.GetString(53818)) Then Str = PathNormalizer.Normalize(Str)
                        ' With an empty extension, nothing is done, so no output schema is packed.
                        Dim ext As String = FieldHelper.GetFileExtension(Str)
                        If ext <> String.Empty Then
                            Dim gpParamVal1 As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                            Dim tmpOut As IGPValue = pGpUtilities.UnpackGPValue(gpParamVal1)
                            Dim pDeTable As IDETable = pGpUtilities.DecodeDETable(tmpOut)
                            If pDeTable Is Nothing Then Exit For 'Input must be feature class or table
                            ' Assigned but not read afterwards.
                            Dim pDEFClass As IDEFeatureClass = pDeTable

                            Dim pDeFields As IFieldsEdit = pDeTable.Fields
                            ' Cloning keeps the input's own field collection unchanged while the
                            ' copy is converted and extended.
                            Dim pDeFieldsClone As IFieldsEdit = CType(pDeFields, ESRI.ArcGIS.esriSystem.IClone).Clone
                            Dim pNewFields As IFields = Nothing

                            If ext = ResourceLoader.GetString(62093) Then '.shp
                                pNewFields = FieldHelper.ToShapefileFields(pDeFieldsClone, Nothing)
                            ElseIf ext = ResourceLoader.GetString(66182) Or ext = ResourceLoader.GetString(62112) Then
                                Dim al As Boolean = True
                                ' An error is raised only when the length check fails and also
                                ' clears al. A failed check that leaves al True still goes on to
                                ' the geodatabase conversion.
                                If Not FieldHelper.HasValidExtensionLength(Str, al) Then
                                    If Not al Then
                                        gpMessages.ReplaceError(iErrorCount, 2, String.Concat(parameter.DisplayName, ResourceLoader.GetString(155214))) '- Output contains invalid extension(s)!
                                        Exit For
                                    End If
                                End If
                                pNewFields = FieldHelper.ToGeodatabaseFields(pDeFieldsClone)
                            Else
                                gpMessages.ReplaceError(iErrorCount, 2, String.Concat(parameter.DisplayName, ResourceLoader.GetString(155366))) '- Invalid output!
                                Exit For
                            End If

                            ' If a conversion returns Nothing, the unconverted clone is kept.
                            If (Not pNewFields Is Nothing) Then pDeFieldsClone = pNewFields

                            Dim fldIndex As Long = pDeFieldsClone.FindField(ResourceLoader.GetString(64580)) 'TargetFID
                            ' The TargetFID field is added only when missing, so revalidating an
                            ' output that already has it does not duplicate the field.
                            If fldIndex = -1 Then
                                Dim pNewFld As IFieldEdit = New Field
                                pNewFld.Name = ResourceLoader.GetString(64580)
                                pNewFld.Type_2 = esriFieldType.esriFieldTypeInteger
                                pDeFieldsClone.AddField(pNewFld)
                            End If


                            ' The output value itself is cloned, so the value unpacked from the
                            ' parameter is not edited in place. Only the clone receives the
                            ' polyline shape type and the new fields.
                            Dim cloneable As ESRI.ArcGIS.esriSystem.IClone = pGpValue
                            Dim pOutValue As IGPValue = cloneable.Clone

                            Dim pDEFc As IDEFeatureClass = pOutValue
                            pDEFc.ShapeType = esriGeometryType.esriGeometryPolyline
                            pDeTable = pDEFc
                            pDeTable.Fields = pDeFieldsClone
                            pOutValue = pDeTable
                            ' Packing writes the prepared schema into the output parameter value,
                            ' which is what the caller receives back.
                            pGpUtilities.PackGPValue(pOutValue, gpParameter)
                        End If
                    End If
                End If
            Next
            Validate = gpMessages
        Catch
            ' Any exception during validation becomes one added error wrapping Err.Description,
            ' and the messages gathered so far are still returned.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523)) ' "Could not execute (" + Err.Description + ")"
            Validate = gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Runs the conversion. The input layer is decoded into a feature class, and the output
    ''' parameter's text is used as the destination path. Errors are reported through message rather
    ''' than thrown. Once the "started" status has been shown, every exit path closes it with the
    ''' final status line.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFC As IFeatureClass = Nothing
        Dim bStatusShown As Boolean = False
        Try
            ' A local variable that hides the field cached by Validate; Execute reads only the
            ' values it is given.
            Dim pParamArray As IArray = paramvalues
            Dim pParam As IGPParameter

            pParam = CType(pParamArray.Element(0), IGPParameter)
            pGpValue = pParam.Value
            ' A parameter value can arrive wrapped in an IGPVariable; unpacking yields the
            ' underlying value before it is decoded.
            If TypeOf pGpValue Is IGPVariable Then
                pGpValue = pGpUtilities.UnpackGPValue(pGpValue)
            End If

            Dim pQf As IQueryFilter = Nothing

            ' Fills pInputFC and pQf by reference from the input value. Only pInputFC is passed on
            ' to the conversion.
            pGpUtilities.DecodeFeatureLayer(pGpValue, pInputFC, pQf)

            pParam = CType(pParamArray.Element(1), IGPParameter)
            pGpValue = pParam.Value
            If TypeOf pGpValue Is IGPVariable Then
                pGpValue = pGpUtilities.UnpackGPValue(pGpValue)
            End If
            Dim pStr As String
            ' The text form of the output value is used as the destination path and in the
            ' messages.
            pStr = pGpValue.GetAsText

            Dim pGpsettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            ' An existing output is deleted only when OverwriteOutput is set, and a warning is
            ' added; the deletion waits until the checks below have passed. Otherwise an error is
            ' added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            If pGpUtilities.Exists(pGpValue) Then
                If pGpsettings.OverwriteOutput Then
                    pOutVal = pGpValue
                Else
                    message.AddError(2, String.Concat(pStr, ResourceLoader.GetString(153605)))
                    Exit Sub
                End If
            End If

            ' Either failed check ends the run with the unlicensed message. Because both checks
            ' run before the deletion below, a failed check leaves any existing output untouched.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.ShowUnlicensedMessage(ResourceLoader.GetString(148))       'Polygons to Polyline
                Exit Sub
            End If
            'Check extensions
            If Not (KeyTable.HasExtension(KeyTable.GetProductCode())) Then
                NativeMethods.ShowUnlicensedMessage(ResourceLoader.GetString(148)) 'Polygons to Polyline
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(String.Concat(pStr, ResourceLoader.GetString(153542))) 'Output dataset will be overwritten
                ' Deletion happens only when pOutVal was set, which requires that the output
                ' exists and that OverwriteOutput is on.
                pGpUtilities.Delete(pOutVal)
            End If

            Dim pTitle As String = ResourceLoader.GetString(155425) & DisplayName '1216 - Geoprocessing Error: 

            Dim pTempFc As IFeatureClass
            Dim str23 As String = DisplayName
            DialogHelper.AppendStatus(ResourceLoader.GetString(155480), str23, True)
            ' Records that a status has been opened, so the Catch block knows it must close it.
            bStatusShown = True

            ' ConvertPolygonToPolyline returning Nothing means the output could not be made. An error is
            ' added and the status is closed before leaving.
            pTempFc = FeatureClassBuilder2.ConvertPolygonToPolyline(pInputFC, pStr, ResourceLoader.GetString(54199))
            If pTempFc Is Nothing Then
                message.AddError(2, String.Concat(ResourceLoader.GetString(153836), str23, pTitle)) '  Could not open """ & str23 & """ dataset. Can not create output dataset.
                DialogHelper.AppendStatus(ResourceLoader.GetString(54021), str23, True) '05 - Could not open ...
                DialogHelper.AppendStatus(ResourceLoader.GetString(54036), "", False)          '08 Could not open ...

                Exit Sub
            End If
            ' Reached only when a feature class came back: this reports success for the dataset
            ' and then the closing status line.
            DialogHelper.AppendStatus(ResourceLoader.GetString(54127), str23, True)        '04 - ... OK
            DialogHelper.AppendStatus(ResourceLoader.GetString(54036), "", False)         '08 Adding data

        Catch ex As Exception
            ' The error text joins a resource prefix with Err.Description. The closing status is
            ' added only if the opening one was shown.
            message.AddError(2, ResourceLoader.GetString(161454) & Err.Description)
            If bStatusShown Then DialogHelper.AppendStatus(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub
End Class
End Namespace
