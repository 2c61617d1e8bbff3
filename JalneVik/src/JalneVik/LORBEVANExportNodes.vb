' Exports point features derived from a polyline layer as a geoprocessing tool, writing them to a
' new feature class with an optional name prefix and three export switches. ParameterInfo defines
' six positional parameters: input layer, output feature class, a field, and three optional
' booleans. Validate and Execute both read these by index 0 to 5, so changing their order breaks
' both. Validate caches the parameter list and gives the output parameter a point schema. Execute
' unpacks the values, runs two gate checks, deletes any existing output it may overwrite, and
' hands the work to FeatureClassBuilder.ExportNodes.
Imports System.Text
Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App


Namespace JalneVik
Public Class LORBEVANExportNodes
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute and reassigned at every parameter step, so it
    ''' only holds the most recently unpacked parameter.
    ''' </summary>
    Private m_pValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call and reused for every later call on
    ''' this instance.
    ''' </summary>
    Private m_parameters As IArray
    ''' <summary>
    ''' One helper instance used for unpacking, packing, existence checks, decoding the input layer
    ''' and deleting the old output.
    ''' </summary>
    Private m_gpUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

#Region "IGPToolBackground Implementation"
    ''' <summary>
    ''' Reports whatever NativeMethods.CheckLicense returns on each read; the setter discards any
    ''' assigned value.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            CanRunInBackground = NativeMethods.CheckLicense
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
#End Region

#Region "IGPFunction Implementation"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ResourceLoader.GetString(10527)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim computerTypeName As Integer = 7
            ' The name object comes from NameFactory for the type number held in computerTypeName.
            IGPFunction_FullName = CType(NameFactory.GetNewName(computerTypeName), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1090
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application directory with a resource string appended, so that
            ' string must supply any separator and file name.
            IGPFunction_HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ResourceLoader.GetString(187009)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = ResourceLoader.GetString(2280)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            'Use the default Dialog
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing depends only on KeyTable.IsLicensed; no parameter state is consulted.
        IGPFunction_IsLicensed = KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' The UID created here is given to the field parameter as its custom control.
            Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            ' If anything in the build throws, the whole list is discarded and Nothing is
            ' returned.
            Try
                uid.Value = ResourceLoader.GetString(152444)

                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim parameter As IGPParameterEdit = New GPParameter
                Dim pFCDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                ' Only polyline layers are accepted as input.
                pFCDomain.AddType(esriGeometryType.esriGeometryPolyline)

                parameter.DataType = New GPFeatureLayerType()
                parameter.Domain = CType(pFCDomain, ESRI.ArcGIS.Geodatabase.IGPDomain)
                parameter.Value = New GPFeatureLayer()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153949)
                parameter.Name = ResourceLoader.GetString(153976)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)

                parameter = New GPParameter()
                ' Output is a new feature class; Validate later sets its point shape and fields on
                ' a clone of this value.
                parameter.DataType = New DEFeatureClassType()
                parameter.Value = New DEFeatureClass()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = ResourceLoader.GetString(154003)
                parameter.Name = ResourceLoader.GetString(154044)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)

                parameter = New GPParameter()
                parameter.DataType = New FieldType()
                ' The field picker is limited to small integer, integer and string fields.
                Dim pField As IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                pField.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pField.AddType(esriFieldType.esriFieldTypeInteger)
                pField.AddType(esriFieldType.esriFieldTypeString)
                parameter.Domain = CType(pField, ESRI.ArcGIS.Geodatabase.IGPDomain)
                parameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(162468)
                parameter.Enabled = True
                ' The dependency uses the same resource name as the input layer parameter, so the
                ' field list is drawn from the chosen layer.
                parameter.AddDependency(ResourceLoader.GetString(153976))
                parameter.Name = ResourceLoader.GetString(162011)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameter.ControlCLSID = uid
                parameters.Add(parameter)

                parameter = New GPParameter()
                parameter.DataType = New GPBooleanType()
                parameter.Value = New GPBoolean()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(187048)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(187091)
                ' The three boolean switches are optional; Execute turns all of them on when none
                ' is set.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(parameter)

                parameter = New GPParameter()
                parameter.DataType = New GPBooleanType()
                parameter.Value = New GPBoolean()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(187122)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(187161)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(parameter)

                parameter = New GPParameter()
                parameter.DataType = New GPBooleanType()
                parameter.Value = New GPBoolean()
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(187188)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(187229)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(parameter)

                IGPFunction_ParameterInfo = parameters
            Catch
                ' A Nothing result leaves m_parameters Nothing, so Validate fails on
                ' m_parameters.Count, reports through its Catch, and tries again on its next call.
                IGPFunction_ParameterInfo = Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks first, then adjusts parameters by position. Only the output
    ''' parameter (index 1) has its value changed, by packing a point schema into it.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim messages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Dim pErrorMessage As ESRI.ArcGIS.Geodatabase.IGPMessage

        Try
            NativeMethods.InitializeATool()

            'Populate the ParameterInfo array only once for ArcObjects Bug-000084393
            If m_parameters Is Nothing Then
                ' After this assignment, later changes to ParameterInfo do not reach this
                ' instance.
                m_parameters = Me.IGPFunction_ParameterInfo
            End If

            ' The returned messages line up with the parameters by index, which is why the loop
            ' reads message i for parameter i.
            messages = m_gpUtils.InternalValidate(m_parameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            ' The loop indexes paramvalues with the cached count, so the caller must pass at least
            ' as many values as there are definitions.
            For i = 0 To m_parameters.Count - 1
                Dim parameter As IGPParameter = DirectCast(m_parameters.Element(i), IGPParameter)
                Dim argument As IGPParameter = DirectCast(paramvalues.Element(i), IGPParameter)
                m_pValue = m_gpUtils.UnpackGPValue(argument)
                pErrorMessage = messages.GetMessage(i)

                ' Parameters with no value are skipped, so an empty output path gets no schema.
                If Not m_pValue.IsEmpty Then
                    'Do the validate logic
                    If i = 0 Then
                        'Validate Layer
                        If m_gpUtils.Exists(m_pValue) Then
                            Dim strLayer As String = m_pValue.GetAsText()
                            If strLayer.Contains(ResourceLoader.GetString(53818)) Then strLayer = PathNormalizer.DeleteDataSourceFromLayerName(strLayer)
                        End If
                    ElseIf i = 1 Then
                        'Validate Target FClasss
                        Dim strTargetFCPath As String = m_pValue.GetAsText()
                        ' A data-source marker, when present, is removed before the workspace part
                        ' of the path is extracted.
                        If strTargetFCPath.Contains(ResourceLoader.GetString(53818)) Then strTargetFCPath = PathNormalizer.DeleteDataSourceFromLayerName(strTargetFCPath)

                        ' An empty workspace part means the output schema is not attached on this
                        ' pass.
                        Dim strWSPath As String = FieldHelper.SplitPath(strTargetFCPath)
                        If Not strWSPath = String.Empty Then
                            ' A fresh collection is built on every Validate call, so the schema is
                            ' rebuilt each time rather than merged with an earlier one.
                            Dim pFields As IFieldsEdit = New Fields()
                            Dim fldIndex As Long

                            'Put FieldsCollection for output feature class and add fields
                            fldIndex = pFields.FindField(ResourceLoader.GetString(54745))
                            ' FindField returns -1 when the name is absent. In this new
                            ' collection, a name is skipped only if an earlier step in this block
                            ' already added it.
                            If fldIndex = -1 Then
                                Dim tmpField As IFieldEdit = New Field()
                                tmpField.Name = ResourceLoader.GetString(54745)
                                tmpField.Type = esriFieldType.esriFieldTypeGeometry
                                pFields.AddField(tmpField)
                            End If

                            fldIndex = pFields.FindField(ResourceLoader.GetString(115780))
                            If fldIndex = -1 Then
                                Dim tmpField As IFieldEdit = New Field()
                                tmpField.Name = ResourceLoader.GetString(115780)
                                tmpField.Type = esriFieldType.esriFieldTypeInteger
                                pFields.AddField(tmpField)
                            End If

                            fldIndex = pFields.FindField(ResourceLoader.GetString(115816))
                            If fldIndex = -1 Then
                                Dim tmpField As IFieldEdit = New Field()
                                tmpField.Name = ResourceLoader.GetString(115816)
                                tmpField.Type = esriFieldType.esriFieldTypeInteger
                                pFields.AddField(tmpField)
                            End If

                            fldIndex = pFields.FindField(ResourceLoader.GetString(115833))
                            If fldIndex = -1 Then
                                Dim tmpField As IFieldEdit = New Field()
                                tmpField.Name = ResourceLoader.GetString(115833)
                                tmpField.Type = esriFieldType.esriFieldTypeInteger
                                pFields.AddField(tmpField)
                            End If

                            fldIndex = pFields.FindField(ResourceLoader.GetString(115850))
                            If fldIndex = -1 Then
                                Dim tmpField As IFieldEdit = New Field()
                                tmpField.Name = ResourceLoader.GetString(115850)
                                tmpField.Type = esriFieldType.esriFieldTypeInteger
                                pFields.AddField(tmpField)
                            End If

                            'Create Output FC
                            Dim pClone As IClone = m_pValue
                            ' The schema is set on a clone of the unpacked value and not on the
                            ' unpacked value itself.
                            Dim pFCValue As IGPValue = pClone.Clone
                            Dim pOutFC As IDEFeatureClass = pFCValue
                            ' The output is declared as point geometry even though the input
                            ' accepts only polylines.
                            pOutFC.ShapeType = esriGeometryType.esriGeometryPoint
                            Dim pOutTable As IDETable = pOutFC
                            pOutTable.Fields = pFields
                            pFCValue = pOutTable
                            ' Packing writes into the argument held in paramvalues, so the caller
                            ' sees the output parameter with a point type and the five fields.
                            m_gpUtils.PackGPValue(pFCValue, argument)
                        End If

                    ElseIf i = 2 Then
                        'Prefix

                    ElseIf i = 3 Then
                        'Export Centroids
                    ElseIf i = 4 Then
                        'Export Centroid w.o. Stream Nr
                    ElseIf i = 5 Then
                        'Export All End Nodes
                    End If
                End If
            Next i

            IGPFunction_Validate = messages
        Catch
            ' The error text wraps Err.Description between two resource strings. It is added to
            ' the messages already returned by InternalValidate, or to the new empty set if that
            ' call did not complete.
            messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            IGPFunction_Validate = messages
        End Try

    End Function

    ''' <summary>
    ''' Reads the six parameters by position, sets defaults, runs two gate checks, and only then
    ''' deletes any existing output and calls ExportNodes. Failures inside the Try become a single
    ''' error message.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFC As IFeatureClass = Nothing
        Dim strOutFCName As String
        Dim strPrefix As String = String.Empty
        Dim parameter As IGPParameter
        Dim pBoolean As IGPBoolean
        Dim bExportCentroids As Boolean
        Dim bExportCentroidNoStreamNr As Boolean
        Dim bExportEndNodes As Boolean

        ' Set only after the progress label is first shown, so the Catch closes the progressor
        ' only when it was actually opened.
        Dim bProgressOpen As Boolean = False
        Try
            Dim pParamValues As IArray = paramvalues
            'pro gp
            parameter = DirectCast(pParamValues.Element(0), IGPParameter)
            m_pValue = parameter.Value

            'pro gp
            If TypeOf m_pValue Is IGPVariable Then
                ' Values passed as variables are unpacked to their underlying value before use.
                m_pValue = m_gpUtils.UnpackGPValue(m_pValue)
            End If

            'Open Input FClass2
            m_gpUtils.DecodeFeatureLayer(m_pValue, pInputFC, Nothing)

            'Get Output FClass
            parameter = DirectCast(pParamValues.Element(1), IGPParameter)
            m_pValue = parameter.Value
            If TypeOf m_pValue Is IGPVariable Then m_pValue = m_gpUtils.UnpackGPValue(m_pValue)
            strOutFCName = m_pValue.GetAsText()
            Dim gpSettingsATool As IGeoProcessorSettings = envMgr

            Dim pOutVal As IGPValue = Nothing
            ' An existing output stops the tool with an error unless the environment allows
            ' overwriting. With overwriting allowed, the value is kept so it can be deleted later.
            If m_gpUtils.Exists(m_pValue) Then
                If gpSettingsATool.OverwriteOutput Then
                    pOutVal = m_pValue
                Else
                    message.AddError(2, strOutFCName & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'Prefix
            parameter = DirectCast(pParamValues.Element(2), IGPParameter)
            m_pValue = parameter.Value
            If TypeOf m_pValue Is IGPVariable Then
                m_pValue = m_gpUtils.UnpackGPValue(m_pValue)
            End If

            ' An empty prefix leaves strPrefix as String.Empty; otherwise surrounding spaces are
            ' trimmed, so "  N " becomes "N".
            If Not m_pValue.IsEmpty Then
                strPrefix = Trim(m_pValue.GetAsText)
            End If

            'Export Centroids
            parameter = DirectCast(pParamValues.Element(3), IGPParameter)
            m_pValue = parameter.Value
            If TypeOf m_pValue Is IGPVariable Then
                m_pValue = m_gpUtils.UnpackGPValue(m_pValue)
            End If
            ' DirectCast throws if the value is not a boolean, and the outer Catch reports that as
            ' an error.
            pBoolean = DirectCast(m_pValue, IGPBoolean)
            bExportCentroids = pBoolean.Value

            'Export Centroid w.o. Stream Nr
            parameter = DirectCast(pParamValues.Element(4), IGPParameter)
            m_pValue = parameter.Value
            If TypeOf m_pValue Is IGPVariable Then
                m_pValue = m_gpUtils.UnpackGPValue(m_pValue)
            End If
            pBoolean = DirectCast(m_pValue, IGPBoolean)
            bExportCentroidNoStreamNr = pBoolean.Value

            'Export All End Nodes
            parameter = DirectCast(pParamValues.Element(5), IGPParameter)
            m_pValue = parameter.Value
            If TypeOf m_pValue Is IGPVariable Then
                m_pValue = m_gpUtils.UnpackGPValue(m_pValue)
            End If
            pBoolean = DirectCast(m_pValue, IGPBoolean)
            bExportEndNodes = pBoolean.Value

            ' For example, if all three switches are False, all three become True and every node
            ' kind is exported. If any one switch is True, the values are kept as given.
            If Not bExportCentroids And Not bExportCentroidNoStreamNr And Not bExportEndNodes Then
                bExportCentroids = True
                bExportCentroidNoStreamNr = True
                bExportEndNodes = True
            End If

            ' This sum of three lookup table entries must equal 10. When it does not, the tool
            ' shows a message and exits without adding an error, and any existing output is left
            ' in place.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The licence is checked out here, before the existing output is deleted. A failed
            ' check shows a message and stops with no error added to the messages.
            If Not KeyTable.CheckLicense(KeyTable.CheckOutLicense()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only after both checks pass, so a failed check never removes the
            ' old output. A warning records the overwrite.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutFCName & ResourceLoader.GetString(153542))
                m_gpUtils.Delete(pOutVal)
            End If

            Dim strFctName As String = ResourceLoader.GetString(155425)
            Dim pAct As String = IGPFunction_DisplayName
            ' Progress is shown under the tool's display name, which is reused in the result
            ' messages below.
            Call DialogHelper.SetProgressorLabel(ResourceLoader.GetString(155480), pAct, True)
            bProgressOpen = True
            ' All node extraction and writing happen in ExportNodes. Nothing as the result is the
            ' only failure signal checked here.
            Dim pFC As IFeatureClass = FeatureClassBuilder.ExportNodes(pInputFC, strOutFCName, bExportCentroids, bExportCentroidNoStreamNr, bExportEndNodes, strPrefix)

            If pFC Is Nothing Then
                ' On failure the error is added, the failure label is shown, and the progressor is
                ' closed before exiting.
                message.AddError(2, ResourceLoader.GetString(153836) & pAct & strFctName)
                Call DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54021), pAct, True)
                Call DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), String.Empty, False)
                Exit Sub
            End If

            ' On success the completion label is shown and the progressor is closed; no output
            ' value is written back to the parameters here.
            DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54127), pAct, True)
            Call DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), String.Empty, False)

        Catch
            ' Any exception is added as one error with Err.Description appended, and the
            ' progressor is closed only if it had been opened.
            message.AddError(2, ResourceLoader.GetString(187258) & Err.Description)
            If bProgressOpen Then Call DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), String.Empty, False)
        End Try
    End Sub
#End Region
End Class
End Namespace
