' Defines a geoprocessing tool that takes a polyline, polygon or multipoint feature layer and an
' output feature class path. It creates that output as a polygon feature class built from the
' input. Validate derives the output schema while the user edits parameters. It clones the input
' fields, adapts them to the target workspace kind, adds an ORIG_FID integer field and packs the
' result back as a polygon feature class value. Execute unpacks both parameters and handles an
' existing output according to the overwrite setting. It runs the license checks, deletes any old
' output and then builds the new feature class, reporting progress text throughout. Both methods
' rely on the parameter order set by ParameterInfo: index 0 is the input and index 1 is the
' output.
Imports System.Text

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Produces a convex bounding polygon for each input feature (multipoint, line or polygon
''' feature type). Each feature in the output contains the ORIG_FID field, the Object ID of
''' the corresponding input feature, allowing join-back to the input attributes.
''' </summary>
Public Class LORBEVANFeaturesToConvexPolygons
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Holds the most recently unpacked parameter value, not only the input. Validate and Execute
    ''' overwrite it for each parameter index, so after a pass it holds the output value.
    ''' </summary>
    Private m_GPValue_InputFeatures As IGPValue
    ''' <summary>
    ''' Parameter definitions cached lazily by Validate on its first call. Their order must match
    ''' the order of paramvalues.
    ''' </summary>
    Private m_ParameterInfo As IArray
    Private m_GPUtilities As IGPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' The getter defers to NativeMethods.IsLegal on every read. The setter discards any assigned
    ''' value.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsLegal()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

#Region "IGPFunction 成员"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute reads this same string as the title for its progress text.
            Return m_resourceManager.GetString("VelriVan_ET_FeaturesToConvexPolygons_C")
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return DirectCast(NameFactory.GetNameObject(74), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1056
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended directly to the application directory, with no
            ' separator inserted between them.
            Return My.Application.Info.DirectoryPath & m_resourceManager.GetString("VelriVan_ET_FeaturesToConvexPolygons_2")
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return m_resourceManager.GetString("VelriVan_ET_FeaturesToConvexPolygons__xml")
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return m_resourceManager.GetString("VelriVan_ET_FeaturesToConvexPolygons")
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework's default parameter dialog in use.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.ValidateProduct.
        Return KeyTable.ValidateProduct()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the definitions makes the property return Nothing
            ' instead of a partial array.
            Try
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'Input Features

                Dim [paramArray] As IArray = New ArrayClass

                ' The domain admits only polylines, polygons and multipoints, so point layers are
                ' rejected by InternalValidate.
                Dim param As IGPParameterEdit = New GPParameterClass
                Dim FCD As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                FCD.AddType(esriGeometryType.esriGeometryPolyline)
                FCD.AddType(esriGeometryType.esriGeometryPolygon)
                FCD.AddType(esriGeometryType.esriGeometryMultipoint)
                ' The value starts as an empty feature layer, so Validate sees IsEmpty until the
                ' user picks an input.
                param.DataType = New GPFeatureLayerTypeClass
                param.Domain = FCD
                param.Value = New GPFeatureLayerClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = m_resourceManager.GetString("VelriVan_ET_FeaturesToConvexPolygons_InputFeatures")
                param.Name = "in_features"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)

                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                'Output Feature Class

                param = New GPParameterClass
                ' The output starts as an empty feature class value. Validate later fills in its
                ' shape type and fields.
                param.DataType = New DEFeatureClassTypeClass
                param.Value = New DEFeatureClassClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = m_resourceManager.GetString("VelriVan_ET_FeaturesToConvexPolygons_OutputFeatureClass")
                param.Name = "out_feature_class"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)

                ' The order of the Add calls fixes index 0 as the input and index 1 as the output.
                ' Validate and Execute both read by these indexes.
                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns one message per parameter. Besides validating, it rewrites the output parameter's
    ''' value so that its schema previews the polygon result.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim errs As IGPMessages = New GPMessagesClass()
        Try
            ' Runs before any parameter work. If it throws, control goes to the Catch block.
            NativeMethods.ValidateCheck()
            'Initialize parameters and messages

            If m_ParameterInfo Is Nothing Then m_ParameterInfo = Me.ParameterInfo

            ' InternalValidate checks requiredness, data type and domain. The messages it returns
            ' line up by index with the parameters, which is what errs.GetMessage(i) and
            ' ReplaceError(i, ...) depend on.
            errs = m_GPUtilities.InternalValidate(m_ParameterInfo, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To m_ParameterInfo.Count - 1
                Dim thisParam As IGPParameter = m_ParameterInfo.Element(i)
                Dim thisParamValue As IGPParameter = paramvalues.Element(i)


                m_GPValue_InputFeatures = m_GPUtilities.UnpackGPValue(thisParamValue)
                Dim thisDiagnostic As IGPMessage = errs.GetMessage(i)

                ' Empty values are skipped, so the output schema is only derived once an output
                ' path has been entered.
                If Not (m_GPValue_InputFeatures.IsEmpty) Then
                    If i = 0 Then
                        If (m_GPUtilities.Exists(m_GPValue_InputFeatures)) Then
                            Dim strInputName As String = m_GPValue_InputFeatures.GetAsText
                            ' Names containing ":" are reduced to a short name through
                            ' PathNormalizer.
                            If strInputName.Contains(":") Then strInputName = PathNormalizer.GetShortNameOfSubtypeFC(strInputName)

                        End If
                    ElseIf i = 1 Then
                        Dim outFCName As String = m_GPValue_InputFeatures.GetAsText
                        If outFCName.Contains(":") Then outFCName = PathNormalizer.GetShortNameOfSubtypeFC(outFCName)
                        ' FieldHelper.GetWks returns the workspace kind for the path. An empty
                        ' string leaves the output value unchanged.
                        Dim Wks1 As String = FieldHelper.GetWks(outFCName)
                        If Not (Wks1 = String.Empty) Then
                            Dim gpVal As IGPParameter = paramvalues.Element(0)
                            Dim value As IGPValue = m_GPUtilities.UnpackGPValue(gpVal)
                            Dim dt As IDETable = m_GPUtilities.DecodeDETable(value)
                            ' If the input cannot be decoded as a table, the loop ends and the
                            ' messages gathered so far are returned.
                            If dt Is Nothing Then Exit For

                            Dim fc As IDEFeatureClass = dt
                            Dim fcFields As IFieldsEdit = dt.Fields
                            Dim obj As IClone = fcFields
                            ' The fields are cloned, so adapting them for the output never alters
                            ' the input's own field collection.
                            Dim orifields As IFieldsEdit = obj.Clone()
                            Dim pOutputFields As IFields = Nothing
                            ' "File" workspaces use CreateFields. "PDB" and "GDB" pass a capacity
                            ' check and then use CreateFields_gdb. Any other kind gets an error on
                            ' the output parameter.
                            If Wks1 = "File" Then
                                pOutputFields = FieldHelper.CreateFields(orifields, Nothing)
                            ElseIf Wks1 = "PDB" Or Wks1 = "GDB" Then
                                Dim hCapacity As Boolean = True
                                ' Capacity is only enforced when IsHaveCapacity reports it could
                                ' decide. In that case hCapacity = False becomes an error.
                                If FieldHelper.IsHaveCapacity(outFCName, hCapacity) Then
                                    If Not hCapacity Then
                                        errs.ReplaceError(i, 2, thisParam.DisplayName + m_resourceManager.GetString("GPTools_CapacityNotEnough"))
                                        Exit For
                                    End If
                                End If
                                pOutputFields = FieldHelper.CreateFields_gdb(orifields)
                            Else
                                errs.ReplaceError(i, 2, thisParam.DisplayName + m_resourceManager.GetString("GPTools_NoWks"))
                                Exit For
                            End If
                            ' If the field helper returns Nothing, the cloned input fields are
                            ' used as they are.
                            If Not pOutputFields Is Nothing Then
                                orifields = pOutputFields
                            End If
                            '添加ORIG_FID字段
                            Dim lIndex As Long = orifields.FindField("ORIG_FID")
                            ' ORIG_FID is added only when absent, so an input that already carries
                            ' it does not get a duplicate.
                            If lIndex = -1 Then
                                Dim pField As IFieldEdit = New FieldClass
                                pField.Name_2 = "ORIG_FID"
                                pField.Type_2 = esriFieldType.esriFieldTypeInteger
                                orifields.AddField(pField)
                            End If

                            ' The output value is cloned before it is modified. The clone is then
                            ' set to polygon shape with the derived fields and packed back into
                            ' the output parameter.
                            Dim clone As IClone = m_GPValue_InputFeatures
                            Dim outVal As IGPValue = clone.Clone()
                            Dim outfeatureclass As IDEFeatureClass = outVal
                            outfeatureclass.ShapeType = esriGeometryType.esriGeometryPolygon
                            dt = outfeatureclass
                            dt.Fields = orifields
                            outVal = dt
                            m_GPUtilities.PackGPValue(outVal, thisParamValue)
                        End If

                    End If
                End If
            Next

            'Called Internal Validate to check the parameter requiredness
            'and if the input values match the data type and domain.
            Return errs

        Catch
            ' Any exception becomes a single error that carries Err.Description, and the message
            ' object is still returned.
            errs.AddError(2, m_resourceManager.GetString("GPTools_clsGPTool_Validate") + Err.Description + m_resourceManager.GetString("VelriVan_Error"))
            Return errs

        End Try
    End Function

    ''' <summary>
    ''' Creates the output feature class. Errors are reported through message instead of being
    ''' thrown.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try
            ' This local shadows the cached field, so Execute works only from the values passed
            ' in.
            Dim m_ParameterInfo As IArray = paramvalues

            ' Retrieve the first input parameter. 
            Dim gpParamFrom As IGPParameter = m_ParameterInfo.Element(0)
            m_GPValue_InputFeatures = gpParamFrom.Value
            ' Variables, such as those passed from a model, are unpacked to their underlying value
            ' before decoding.
            If TypeOf m_GPValue_InputFeatures Is IGPVariable Then m_GPValue_InputFeatures = m_GPUtilities.UnpackGPValue(m_GPValue_InputFeatures)
            ' DecodeFeatureLayer fills pFeatureClass with the input's feature class.
            m_GPUtilities.DecodeFeatureLayer(m_GPValue_InputFeatures, pFeatureClass, Nothing)
            ' Retrieve the second input parameter.            
            gpParamFrom = m_ParameterInfo.Element(1)
            m_GPValue_InputFeatures = gpParamFrom.Value
            If TypeOf m_GPValue_InputFeatures Is IGPVariable Then m_GPValue_InputFeatures = m_GPUtilities.UnpackGPValue(m_GPValue_InputFeatures)
            Dim outFCName As String = m_GPValue_InputFeatures.GetAsText()
            Dim GPEnv As IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' If the output exists and overwriting is allowed, it is remembered for deletion.
            ' Otherwise the method reports an error and returns before anything changes.
            If (m_GPUtilities.Exists(m_GPValue_InputFeatures)) Then
                If GPEnv.OverwriteOutput = True Then
                    pOutVal = m_GPValue_InputFeatures
                Else
                    message.AddError(2, outFCName + m_resourceManager.GetString("GPTools_outfcNoExist"))
                    Exit Sub
                End If
            End If
            ' Unless this sum over LookupTables.Offsets equals 10, the tool exits with resource
            ' string 148.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Call NativeMethods.ExitThisTool(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' A key read through KeyTable must pass CheckKey, or the tool exits the same way.
            If Not KeyTable.CheckKey(KeyTable.ReadKey()) Then
                Call NativeMethods.ExitThisTool(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion comes after the license checks, so a failed check leaves an existing output
            ' in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outFCName + m_resourceManager.GetString("GPTools_outfcExist"))
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim pDisplayName As String = m_resourceManager.GetString("VelriVan_ET_FeaturesToConvexPolygons_OutDisplayName")
            Dim pOutputFC As IFeatureClass
            Dim pDisplayName1 As String = DisplayName

            Dim bRet As Boolean
            Dim strTemp As String
            strTemp = ResourceLoader.GetString(155480)
            ' Progress text is shown here. bProgressOpen lets the Catch block reset it if a later
            ' step throws.
            bRet = DialogHelper.FlashText(strTemp, pDisplayName1, True)
            bProgressOpen = True
            ' The new polygon feature class, with a spatial index, is built from the input feature
            ' class at outFCName.
            pOutputFC = FeatureClassBuilder2.AddFeatureClassWithSpatialIndex(pFeatureClass, outFCName, "POLYGON", "0", "True", 0.0)

            ' A Nothing result is reported as an error. The progress text is then reset to the
            ' default name before returning.
            If pOutputFC Is Nothing Then
                message.AddError(2, m_resourceManager.GetString("GPTools_errresult") + pDisplayName1 + pDisplayName)
                strTemp = ResourceLoader.GetString(54021)
                DialogHelper.FlashText(strTemp, pDisplayName1, True)
                strTemp = m_resourceManager.GetString("GPTools_defaultName")
                bRet = DialogHelper.FlashText(strTemp, "", False)
                Exit Sub
            Else
                ' On success, a completion text is shown and the display is then reset to the
                ' default name.
                strTemp = m_resourceManager.GetString("GPTools_successresult")
                bRet = DialogHelper.FlashText(strTemp, pDisplayName1, True)
                strTemp = m_resourceManager.GetString("GPTools_defaultName")
                bRet = DialogHelper.FlashText(strTemp, "", False)
            End If
        Catch
            message.AddError(2, m_resourceManager.GetString("GPTools_clsGPTool_Execute") + Err.Description)
            ' The display is reset only if the progress text had been shown before the exception.
            If bProgressOpen Then DialogHelper.FlashText(m_resourceManager.GetString("GPTools_defaultName"), "", False)

            'Return from execute with error
            Exit Sub
        End Try
    End Sub


#End Region
End Class
End Namespace
