' Defines a geoprocessing tool that reads a polyline feature layer, a tolerance and output names,
' then hands them to FeatureClassBuilder.SpikeClean to write a cleaned polyline feature class and,
' optionally, a spike error feature class. ParameterInfo fixes four parameters in the order input,
' output, tolerance, error output, and both Validate and Execute read them by those indexes, so
' the order must stay in step. Validate defaults the tolerance from the input data, checks its
' range and builds the output schemas from cloned input fields. Execute unpacks the runtime
' values, applies the overwrite setting, runs its checks, deletes outputs being replaced, then
' runs the cleaning while reporting status through DialogHelper.
#Region " Imports "
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports App
#End Region

Namespace JalneVik
Public Class LORBEVANCleanPolyline
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    ''' <summary>
    ''' Holds the value most recently unpacked in Validate or Execute; each step overwrites it, so
    ''' it only means something right after the assignment that feeds it.
    ''' </summary>
    Private m_value As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Cached parameter schema, filled lazily from ParameterInfo on the first Validate call and
    ''' reused on later calls.
    ''' </summary>
    Private _parameters As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Shared GPUtilities instance used for packing, unpacking, decoding, existence checks and
    ''' deletion across both Validate and Execute.
    ''' </summary>
    Private gpUtil As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass

    ''' <summary>
    ''' The getter's answer comes from NativeMethods.CheckVersion; assigning the property has no
    ''' effect because the setter is empty.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CheckVersion()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Clean Polyline"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim i As Integer = 1
            IGPFunction_FullName = NameFactory.GetFunctionName(i)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1015
        End Get
    End Property


    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & "\Resources\DataManagementTools.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_CleanPolyline.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_CleanPolyline"
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing leaves the framework to use its standard parameter dialog rather than a
    ''' custom one.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No custom renderer is supplied for any parameter.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.CheckLicence()
    End Function

    ''' <summary>
    ''' Builds a new array on every read; Validate caches one copy in _parameters, and on any
    ''' exception the getter returns Nothing instead of a partial list.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim paramsarr As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                'input polyline feature class
                Dim featuretypes As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                Dim param As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

                featuretypes = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass()
                ' The domain restricts the input to polyline feature classes, so point or polygon
                ' layers are rejected by the framework's own validation.
                featuretypes.AddType(esriGeometryType.esriGeometryPolyline)

                ' A feature layer type lets the user pick either a map layer or a feature class on
                ' disk as the input.
                param.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                param.Domain = featuretypes

                param.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Input Polyline Feature Class"
                param.Name = "in_polyline_features"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramsarr.Add(param)
                'output feature class
                param = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output is described as a data element feature class, which lets Validate
                ' later attach a shape type and field list to it before it exists.
                param.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                param.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "Output Polyline Feature Class"
                param.Name = "out_polyline_features"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramsarr.Add(param)
                'Input Tolerance
                param = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The tolerance starts as an empty double; Validate fills it from the input data
                ' until the user edits it.
                param.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                param.Value = New GPDoubleClass()
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Tolerance"
                param.Enabled = True
                param.Name = "spike_tolerance"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramsarr.Add(param)
                'Error output Feature Class
                param = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                param.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                param.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "Spike Error Output Polyline Features"
                param.Enabled = True
                param.Name = "spike_out_features"
                ' Being optional, this may be left blank; Execute then treats the blank name as
                ' "no error output requested".
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paramsarr.Add(param)

                Return paramsarr
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Checks and completes the parameter values by index. It runs the framework's internal
    ''' validation first, then walks the parameters in ascending order so that the tolerance derived
    ''' from the input at index 0 is available when index 2 is checked in the same call.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' Stays 0 when the input is empty or missing, and the tolerance range warnings below are
        ' then skipped by their "Not (dSHeight = 0)" guards.
        Dim dSHeight As Double
        Dim i As Integer
        Dim pFC As IFeatureClass = Nothing
        Dim msg As IGPMessage
        Dim msgs As IGPMessages = New GPMessagesClass()
        Dim para As IGPParameter
        Dim paramvar As IGPParameter
        Try
            NativeMethods.Initialize()
            If _parameters Is Nothing Then _parameters = ParameterInfo
            ' Yields one message slot per parameter, which the loop later replaces by index with
            ' errors or warnings.
            msgs = gpUtil.InternalValidate(_parameters, paramvalues, updateValues, True, envMgr)
            For i = 0 To _parameters.Count - 1
                para = CType(_parameters.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                paramvar = CType(paramvalues.Element(i), IGPParameter)
                m_value = gpUtil.UnpackGPValue(paramvar)
                msg = msgs.GetMessage(i)
                ' Empty parameters are skipped entirely, so none of the schema or range logic runs
                ' until the user has supplied a value.
                If Not m_value.IsEmpty() Then
                    If i = 0 Then
                        If gpUtil.Exists(m_value) = True Then
                            Dim tmpPlyFeatName As String
                            tmpPlyFeatName = m_value.GetAsText()
                            If tmpPlyFeatName.Contains("\") Then tmpPlyFeatName = PathNormalizer.GetObjIDFromShpPath(tmpPlyFeatName)
                            gpUtil.DecodeFeatureLayer(m_value, pFC, Nothing)
                            ' The input's tolerance becomes the reference for both the default
                            ' value and the range warnings on the tolerance parameter.
                            dSHeight = NativeMethods.GetTolerance(pFC)
                            Dim para1 As IGPParameter
                            para1 = CType(paramvalues.Element(2), IGPParameter)
                            ' Only a tolerance the user has not edited is overwritten, so a typed
                            ' value survives later changes to the input.
                            If para1.Altered = False Then
                                Dim toleranceValue As IGPValue = gpUtil.UnpackGPValue(para1)
                                ' Formatted to five decimals, so a derived 0.0012345 is shown as
                                ' 0.00123.
                                toleranceValue.SetAsText(dSHeight.ToString("0.00000"))
                                gpUtil.PackGPValue(toleranceValue, para1)
                                ' Validation is rerun so the message list reflects the tolerance
                                ' just written back; msgs is replaced, and later indexes read from
                                ' this new list.
                                msgs = gpUtil.InternalValidate(_parameters, paramvalues, updateValues, True, envMgr)
                            End If
                        End If
                    ElseIf i = 1 Then
                        Dim strL1 As String
                        Dim strOnlyName As String
                        strL1 = m_value.GetAsText
                        If strL1.Contains("\") Then strL1 = PathNormalizer.GetObjIDFromShpPath(strL1)
                        ' The cleaned name decides which field preparation applies: "line", "arc"
                        ' or "curve"; any other non-empty result is reported as an error.
                        strOnlyName = FieldHelper.GenerateValidOutputName(strL1)
                        If strOnlyName <> String.Empty Then
                            Dim inPlyFeatout As ESRI.ArcGIS.Geoprocessing.IGPParameter
                            inPlyFeatout = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                            Dim inplyVou As ESRI.ArcGIS.Geodatabase.IGPValue = gpUtil.UnpackGPValue(inPlyFeatout)
                            Dim pDETable As IDETable
                            pDETable = gpUtil.DecodeDETable(inplyVou)
                            ' If the input cannot be read as a table description, the loop stops
                            ' and the remaining parameters are not checked in this pass.
                            If pDETable Is Nothing Then Exit For
                            Dim ipfc As IDEFeatureClass
                            Dim ipFields As IFieldsEdit
                            Dim ipFieldsEdit As IFieldsEdit
                            Dim pClone As IClone
                            ipfc = pDETable
                            ipFields = pDETable.Fields
                            pClone = ipFields
                            ' Fields are cloned so the schema changes below never touch the
                            ' input's own field list.
                            ipFieldsEdit = pClone.Clone
                            Dim ipLeyer As IFields = Nothing
                            If strOnlyName = "line" Then
                                Dim ipSharedTable As IFields
                                ipSharedTable = ipFieldsEdit
                                ipLeyer = FieldHelper.prepare_Field(ipSharedTable, Nothing)
                            ElseIf strOnlyName = "arc" Or strOnlyName = "curve" Then
                                Dim bAddM As Boolean = True
                                ' For "arc" or "curve", when the M-field check succeeds but
                                ' reports that M values cannot be added, an error is placed on
                                ' this parameter and checking stops.
                                If FieldHelper.CheckSelectableMField(strL1, bAddM) = True Then
                                    If bAddM = False Then
                                        msgs.ReplaceError(i, 2, para.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                Dim ipSharedTable As IFields
                                ipSharedTable = ipFieldsEdit
                                ipLeyer = FieldHelper.prepare_Field_arc(ipSharedTable)
                            Else
                                msgs.ReplaceError(i, 2, para.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If
                            ' A field list is returned only by the helpers; if they give Nothing,
                            ' the unchanged clone of the input fields is used.
                            If Not ipLeyer Is Nothing Then
                                ipFieldsEdit = ipLeyer
                            End If
                            Dim ipOutputLayer1 As ESRI.ArcGIS.Geodatabase.IGPValue
                            Dim ipDesLayer1 As IDEFeatureClass
                            pClone = m_value
                            ' The output value is cloned, given the input's shape type and the
                            ' prepared fields, then packed back so later tools see the output's
                            ' schema before it is created.
                            ipOutputLayer1 = pClone.Clone
                            ipDesLayer1 = ipOutputLayer1
                            ipDesLayer1.ShapeType = ipfc.ShapeType
                            pDETable = ipDesLayer1
                            pDETable.Fields = ipFieldsEdit
                            ipOutputLayer1 = pDETable
                            gpUtil.PackGPValue(ipOutputLayer1, paramvar)
                        End If
                    ElseIf i = 2 Then
                        ' Text that is not a number makes CDbl throw, which is handled by the
                        ' Catch at the end as a failed validation.
                        If CDbl(m_value.GetAsText) < 0 Then
                            msgs.ReplaceError(i, 2, para.DisplayName & ResourceLoader.GetString(153445))
                        ElseIf CDbl(m_value.GetAsText) = 0 Then
                            msgs.ReplaceWarning(i, ResourceLoader.GetString(176155))
                        ElseIf CDbl(m_value.GetAsText) > (dSHeight * 100000) And Not (dSHeight = 0) Then
                            msgs.ReplaceWarning(i, ResourceLoader.GetString(176282))
                        ElseIf CDbl(m_value.GetAsText) < (dSHeight / 100) And Not (dSHeight = 0) Then
                            msgs.ReplaceWarning(i, ResourceLoader.GetString(176444))
                        ElseIf CDbl(m_value.GetAsText) > (dSHeight * 1000) And Not (dSHeight = 0) Then
                            msgs.ReplaceWarning(i, ResourceLoader.GetString(176602))
                        End If
                    ElseIf i = 3 Then
                        ' The error output goes through the same name check and field preparation
                        ' as the main output.
                        Dim outfea As String = m_value.GetAsText
                        If outfea.Contains("\") Then outfea = PathNormalizer.GetObjIDFromShpPath(outfea)
                        Dim strName As String = FieldHelper.GenerateValidOutputName(outfea)
                        If strName <> String.Empty Then
                            Dim inPlyFeatout As ESRI.ArcGIS.Geoprocessing.IGPParameter
                            inPlyFeatout = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                            Dim inplyVou As ESRI.ArcGIS.Geodatabase.IGPValue = gpUtil.UnpackGPValue(inPlyFeatout)
                            Dim pDETable As IDETable
                            pDETable = gpUtil.DecodeDETable(inplyVou)
                            If pDETable Is Nothing Then Exit For
                            Dim ipFields As IFieldsEdit
                            Dim ipFieldsEdit As IFieldsEdit
                            Dim pClone As IClone
                            ipFields = pDETable.Fields
                            pClone = ipFields
                            ipFieldsEdit = pClone.Clone
                            Dim ipLeyer As IFields = Nothing
                            If strName = "line" Then
                                Dim ipSharedTable As IFields
                                ipSharedTable = ipFieldsEdit
                                ipLeyer = FieldHelper.prepare_Field(ipSharedTable, Nothing)
                            ElseIf strName = "arc" Or strName = "curve" Then
                                Dim bAddM As Boolean = True
                                If FieldHelper.CheckSelectableMField(outfea, bAddM) = True Then
                                    If bAddM = False Then
                                        msgs.ReplaceError(i, 2, para.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                Dim ipSharedTable As IFields
                                ipSharedTable = ipFieldsEdit
                                ipLeyer = FieldHelper.prepare_Field_arc(ipSharedTable)
                            Else
                                msgs.ReplaceError(i, 2, para.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If
                            If Not ipLeyer Is Nothing Then
                                ipFieldsEdit = ipLeyer
                            End If
                            ' An integer field PTS_TMP_ID is added when the prepared schema does
                            ' not already have one, so adding it twice is avoided.
                            Dim FIdx As Long = ipFieldsEdit.FindField("PTS_TMP_ID")
                            If FIdx = -1 Then
                                Dim FEdit As IFieldEdit = New Field
                                FEdit.Name = "PTS_TMP_ID"
                                FEdit.Type = esriFieldType.esriFieldTypeInteger
                                ipFieldsEdit.AddField(FEdit)
                            End If
                            Dim _clone As IClone = m_value
                            Dim ipLayer As IGPValue
                            Dim ipDesLayer As IDEFeatureClass = _clone.Clone
                            ' Unlike the main output, which copies the input's shape type, the
                            ' error output is always declared as polyline.
                            ipDesLayer.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                            pDETable = ipDesLayer
                            pDETable.Fields = ipFieldsEdit
                            ipLayer = ipDesLayer
                            gpUtil.PackGPValue(ipLayer, paramvar)
                        End If
                    End If
                End If
            Next
            Return msgs
        Catch
            msgs.AddError(2, "Failed Validation: " & Err.Description & ResourceLoader.GetString(153523))
            Return msgs
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Runs the tool. Nothing is written or deleted until every output passes the overwrite check
    ''' and the checks before cleaning succeed, and errors are reported through message rather than
    ''' thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bProgressOpen As Boolean = False
        Try
            Dim ipFC As IFeatureClass = Nothing
            ' From here on a local array holds the runtime values passed in; the cached parameters stay.
            Dim _parameters As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim para As IGPParameter = CType(_parameters.Element(0), IGPParameter)
            Dim gpDataInput As IFeatureClass
            m_value = para.Value
            ' Values can arrive wrapped as IGPVariable, so each one is unpacked before it is
            ' decoded or read as text.
            If TypeOf m_value Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            ' Decoding fills ipFC with the input feature class that SpikeClean reads.
            gpUtil.DecodeFeatureLayer(m_value, ipFC, Nothing)
            'The output fc
            para = CType(_parameters.Element(1), IGPParameter)
            m_value = para.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            Dim outputFCview As String = m_value.GetAsText
            'check overwrite and environment
            Dim pGPSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only recorded for deletion here; when overwrite is off the
            ' tool stops before doing any work.
            If gpUtil.Exists(m_value) = True Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = m_value
                Else
                    message.AddError(2, outputFCview & " exists. Overwrite is not enabled.")
                    Exit Sub
                End If
            End If
            'Get tolerance
            Dim dSpikeTolerance As Double
            para = CType(_parameters.Element(2), IGPParameter)
            m_value = para.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            ' The tolerance is read back as text, so an empty or non-numeric value throws and ends
            ' in the Catch below.
            dSpikeTolerance = CDbl(m_value.GetAsText)

            'Get the optional spike error output
            Dim strOutSpikeName As String
            para = CType(_parameters.Element(3), IGPParameter)
            m_value = para.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = gpUtil.UnpackGPValue(m_value)
            End If
            strOutSpikeName = m_value.GetAsText
            'check overwrite and environment
            Dim pOutVal2 As IGPValue = Nothing
            ' With a blank error output name this existence check is expected to find nothing, so
            ' no overwrite handling applies.
            If gpUtil.Exists(m_value) = True Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal2 = m_value
                Else
                    message.AddError(2, strOutSpikeName & " exists. Overwrite is not enabled.")
                    Exit Sub
                End If
            End If

            Dim TypSel As Boolean
            ' A blank or whitespace-only name turns the error output off; SpikeClean receives this
            ' flag together with the name.
            If Len(Trim(strOutSpikeName)) = 0 Then
                TypSel = False
            Else
                TypSel = True
            End If
            '*****************************
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                Dim bEC As Boolean = NativeMethods.ShowErrMsg("ETS0")
                Exit Sub
            Else
                If KeyTable.ChckOnLineInit(KeyTable.ChckOnLine()) = False Then
                    Dim bExt As Boolean = NativeMethods.ShowErrMsg("ETS0")
                    Exit Sub
                End If
            End If

            ' Existing outputs are deleted only after every earlier check has passed, so a
            ' rejected run leaves existing data in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFCview & " already exists. It will be overwritten.")
                gpUtil.Delete(pOutVal)
            End If
            If pOutVal2 IsNot Nothing Then
                message.AddWarning(strOutSpikeName & " already exists. It will be overwritten.")
                gpUtil.Delete(pOutVal2)
            End If

            'clean spike
            Dim DataObjec As IFeatureClass = Nothing
            Dim StrPreOpError As String = ResourceLoader.GetString(155425)
            Dim StrPreOpTitle As String = Me.DisplayName
            ' The status display is opened here, and bProgressOpen tells the Catch whether it must
            ' close it with "O4".
            DialogHelper.SetOperationStatus("Clean Polyline", StrPreOpTitle, True)
            bProgressOpen = True

            ' SpikeClean reads ipFC, writes outputFCview using the tolerance and, when TypSel is
            ' True, also writes the spike error output named strOutSpikeName; a result of Nothing
            ' means it failed.
            gpDataInput = FeatureClassBuilder.SpikeClean(ipFC, outputFCview, "spikesplit", dSpikeTolerance, ResourceLoader.GetString(54199), True, TypSel, strOutSpikeName, DataObjec)
            ' On failure the error message joins resource 153836, the tool name and resource
            ' 155425, and the status display is updated and closed before returning.
            If gpDataInput Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & StrPreOpTitle & StrPreOpError)
                DialogHelper.SetOperationStatus("O6", StrPreOpTitle, True)
                DialogHelper.SetOperationStatus("O4", "", False)
                Exit Sub
            End If
            ' On success the status is updated from resource 54127 and then closed with "O4".
            DialogHelper.SetOperationStatus(ResourceLoader.GetString(54127), StrPreOpTitle, True)
            DialogHelper.SetOperationStatus("O4", "", False)

        Catch
            ' Any exception is reported as a single error; the status display is closed only if it
            ' was opened earlier.
            message.AddError(2, "Error Generating spike lines: " & Err.Description)
            If bProgressOpen Then DialogHelper.SetOperationStatus("O4", "", False)
        End Try
    End Sub
End Class
End Namespace
