' Defines a geoprocessing tool that creates a feature class of grid cells, as polygons or
' polylines, over an envelope with a given cell size and an optional second size. ParameterInfo
' fixes seven parameters in index order, and Validate and Execute both read them by that index
' through Element(i). Validate runs the framework's internal validation on every call. It then
' writes an output schema into the output value, fills the extent from a chosen layer unless the
' user has edited it, and rejects negative cell sizes. Execute unpacks the same values, checks
' overwrite and install, deletes any existing output, and hands everything to
' FeatureClassFactory.CreateGrid while a status dialog is shown. The fields m_ParameterInfo,
' m_Param and m_WsPath carry state between these calls.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the background-processing
''' setting can come from NativeMethods rather than a constant.
''' </summary>
Public Class LORBEVANVectorGridExtents
    Implements IGPFunction
    Implements IGPToolBackground

    ' Wizard Framework Members
    Private m_ParameterInfo As IArray
    ''' <summary>
    ''' Shared helper used for every unpack, pack, existence check, internal validation and delete
    ''' in Validate and Execute.
    ''' </summary>
    Private pGPUtils As New GPUtilities
    ''' <summary>
    ''' Scratch slot holding the unpacked value of whichever parameter is being handled; each step
    ''' in Validate and Execute overwrites it, so its content between calls means nothing.
    ''' </summary>
    Private m_Param As IGPValue
    ''' <summary>
    ''' Compared by object reference in Validate, so the extent is refilled only when a different
    ''' value object arrives for the layer parameter.
    ''' </summary>
    Private m_WsPath As IGPValue = Nothing   'last layer used to fill in the extent

    ' Properties -- Advanced / Background
    ' If set to true, then this tool can use background processing.
    ' Many Geoprocessing tools have no need to run in the background because they are very
    ' simple and do not take much time.  If you expect your geoprocessing tool to take some time
    ' to validate or execute, then set this to true so people can use your tool in the background if they want.
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter discards its value, so assigning this property has no effect; the result
            ' comes only from NativeMethods.IsBackgroundAllowed.
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property


    ' Properties -- IGPFunction

    ' The name which will be used for this tool when shown in the ArcToolbox
    ' or as a command line tool path
    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            ' The tool name comes from the resource table, so changing that string changes the
            ' name used in command-line and model paths.
            Return ResourceLoader.GetString(4097)
        End Get
    End Property

    ' The interactive Wizards label used to display the tool in the ArcToolbox
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(24564)
        End Get
    End Property

    ' The CoClass ID of the dialog to be shown when this GP Tool is double clicked in the ArcToolbox
    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves ArcToolbox to build its standard dialog from ParameterInfo.
            Return Nothing
        End Get
    End Property

    ' The full pathname of the help file to register for this tool
    ' This can be a call to the help system or a html file
    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The resource string is appended directly to the directory path with no separator
            ' inserted here, so one of the two must supply it.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    ' The ArcToolbox "What's this?" help for this function
    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1151
        End Get
    End Property


    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(191019)

        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.CreateFunctionName(64)
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is delegated to KeyTable; Execute separately checks the install against the
        ' license level before doing any work.
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get


            ' Any exception while building the definitions returns Nothing instead of a partly
            ' filled array.
            Try

                ' The add order below (0 output, 1 spatial reference, 2 geometry type, 3 extent
                ' layer, 4 extent, 5 cell size, 6 second cell size) is the index contract that
                ' Validate and Execute read through Element(i); reordering must be mirrored in
                ' both.
                Dim gpParams As IArray = New ESRI.ArcGIS.esriSystem.Array

                ' output feature class
                Dim param0 As IGPParameterEdit = New GPParameter
                ' Starts as an empty DEFeatureClass; Validate replaces the passed value with a
                ' clone that carries the shape type and fields.
                param0.DataType = New DEFeatureClassType
                param0.Value = New DEFeatureClass
                param0.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param0.DisplayName = ResourceLoader.GetString(154003)
                param0.Enabled = True
                param0.Name = ResourceLoader.GetString(154044)
                param0.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                gpParams.Add(param0)

                '  grid spatial reference
                Dim param1 As IGPParameterEdit = New GPParameter
                param1.DataType = New GPSpatialReferenceType
                param1.Value = New GPSpatialReference
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = ResourceLoader.GetString(156876)
                param1.Enabled = True
                param1.Name = ResourceLoader.GetString(158522)
                ' Optional; when it is left empty, Execute uses an UnknownCoordinateSystem.
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                gpParams.Add(param1)

                ' output geometry type
                Dim param2 As IGPParameterEdit = New GPParameter
                param2.DataType = New GPStringType
                param2.Value = New GPString
                param2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param2.DisplayName = ResourceLoader.GetString(189349)
                param2.Enabled = True
                param2.Name = ResourceLoader.GetString(189368)
                param2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Each code and its display name are the same string, and these exact strings are
                ' compared in Validate and Execute to choose between the two geometry types.
                Dim codedDomain As IGPCodedValueDomain = New GPCodedValueDomain
                codedDomain.AddStringCode(ResourceLoader.GetString(9171), ResourceLoader.GetString(9171))
                codedDomain.AddStringCode(ResourceLoader.GetString(9338), ResourceLoader.GetString(9338))

                param2.Domain = CType(codedDomain, IGPDomain)

                gpParams.Add(param2)

                ' optional extent layer
                Dim param3 As IGPParameterEdit = New GPParameter
                param3.DataType = New GPFeatureLayerType
                param3.Value = New GPFeatureLayer
                param3.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param3.DisplayName = ResourceLoader.GetString(188848)
                param3.Enabled = True
                param3.Name = ResourceLoader.GetString(188881)
                ' Optional, because it only serves to fill the extent parameter during validation;
                ' Execute never reads index 3.
                param3.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                gpParams.Add(param3)

                ' Extent
                Dim param4 As IGPParameterEdit = New GPParameter
                param4.DataType = New GPEnvelopeType
                param4.Value = New GPEnvelope
                param4.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param4.DisplayName = ResourceLoader.GetString(188914)
                param4.Enabled = True
                param4.Name = ResourceLoader.GetString(188914)
                ' Required even though the layer is optional, since Execute passes this envelope
                ' to CreateGrid as the grid's bounds.
                param4.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Uses the same resource ID as param3's Name, which keeps the dependency tied to
                ' the extent-layer parameter.
                param4.AddDependency(ResourceLoader.GetString(188881))

                gpParams.Add(param4)

                ' cell size
                Dim param5 As IGPParameterEdit = New GPParameter
                param5.DataType = New GPDoubleType
                param5.Value = New GPDouble
                param5.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param5.DisplayName = ResourceLoader.GetString(191072)
                param5.Enabled = True
                param5.Name = ResourceLoader.GetString(191095)
                param5.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                gpParams.Add(param5)

                ' optional second cell size, defaults to the first
                Dim param6 As IGPParameterEdit = New GPParameter
                param6.DataType = New GPDoubleType
                param6.Value = New GPDouble
                param6.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param6.DisplayName = ResourceLoader.GetString(191118)
                param6.Enabled = True
                param6.Name = ResourceLoader.GetString(191141)
                ' Optional; when it is empty, Execute uses the first cell size for it.
                param6.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                gpParams.Add(param6)

                Return gpParams

            Catch
                Return Nothing
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Called repeatedly by the framework, with updateValues telling whether values may be
    ''' rewritten; errors found later replace the per-parameter messages from internal validation by
    ''' index.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim msgs As IGPMessages = New GPMessages
        Dim i As Integer
        Dim gpParameter As IGPParameter3
        Dim paramvar As IGPParameter

        Try
            NativeMethods.InitializeValidation()

            ' The definitions are built once on first validation and then reused for every later
            ' call.
            If m_ParameterInfo Is Nothing Then m_ParameterInfo = Me.ParameterInfo
            ' internal validate
            msgs = pGPUtils.InternalValidate(m_ParameterInfo, paramvalues, updateValues, True, envMgr)

            ' now go through each parameter to check its value
            For i = 0 To m_ParameterInfo.Count - 1

                ' Definitions and values are paired by index, so paramvalues must have at least as
                ' many elements as the definitions.
                gpParameter = m_ParameterInfo.Element(i)
                paramvar = paramvalues.Element(i)
                m_Param = pGPUtils.UnpackGPValue(paramvar)

                Dim overallparammsg As IGPMessage = msgs.GetMessage(i)

                ' check if the params are empty
                If Not m_Param.IsEmpty Then

                    ' build the output schema from the first value
                    If i = 0 Then
                        Dim fname As String = m_Param.GetAsText
                        ' Quotes are stripped only when the text contains the resource string,
                        ' before the path is resolved.
                        If fname.Contains(ResourceLoader.GetString(53818)) Then fname = PathNormalizer.RemoveQuotes(fname)
                        Dim infile As String = FieldHelper.GetFeatureClassPath(fname)
                        ' An empty resolved path leaves the output value as it is.
                        If infile <> "" Then
                            ' A new Fields collection starts empty, so each FindField below
                            ' returns -1 and all three fields are added on every pass.
                            Dim pfields As IFieldsEdit = New Fields
                            Dim pos As Long = pfields.FindField(ResourceLoader.GetString(54745))
                            If pos = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name_2 = ResourceLoader.GetString(54745)
                                pField.Type_2 = esriFieldType.esriFieldTypeOID
                                pfields.AddField(pField)
                            End If
                            pos = pfields.FindField(ResourceLoader.GetString(64580))
                            If pos = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name_2 = ResourceLoader.GetString(64580)
                                pField.Type_2 = esriFieldType.esriFieldTypeInteger
                                pfields.AddField(pField)
                            End If
                            pos = pfields.FindField(ResourceLoader.GetString(121932))
                            If pos = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name_2 = ResourceLoader.GetString(121932)
                                pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pfields.AddField(pField)
                            End If
                            ' The clone is edited and then packed into paramvar, so the passed
                            ' value changes while the stored definition value stays untouched.
                            Dim pClone As IClone = CType(m_Param, IClone)
                            Dim clonedValue As IGPValue = CType(pClone.Clone(), IGPValue)
                            Dim idfc As IDEFeatureClass = CType(clonedValue, IDEFeatureClass)
                            ' Reads the geometry type straight from index 2, which already holds
                            ' its value even though the loop has not reached it; text matching
                            ' neither domain string leaves the cloned shape type as it was.
                            Dim v2 As IGPValue = pGPUtils.UnpackGPValue(paramvalues.Element(2))
                            Dim gpsrstyp As String = v2.GetAsText
                            If gpsrstyp = ResourceLoader.GetString(9338) Then
                                idfc.ShapeType = esriGeometryType.esriGeometryPolyline
                            ElseIf gpsrstyp = ResourceLoader.GetString(9171) Then
                                idfc.ShapeType = esriGeometryType.esriGeometryPolygon
                            End If
                            Dim idt As IDETable = CType(idfc, IDETable)
                            idt.Fields = pfields
                            clonedValue = CType(idt, IGPValue)
                            ' Writing the schema back into the passed parameter lets the framework
                            ' see the output's shape type and fields before the tool runs.
                            pGPUtils.PackGPValue(clonedValue, paramvar)
                        End If

                    ElseIf i = 1 Then

                    ElseIf i = 2 Then

                    ElseIf i = 3 Then
                        ' Only a layer that exists is used to fill the extent.
                        If pGPUtils.Exists(m_Param) Then
                            If m_WsPath IsNot m_Param Then
                                m_WsPath = m_Param
                                Dim pEnvParam As IGPParameter = paramvalues.Element(4)
                                ' Altered is False while the user has not edited the extent, so a
                                ' typed extent is never overwritten by the layer's.
                                If pEnvParam.Altered = False Then
                                    Dim pEnvValue As IGPValue
                                    Dim pFeatClass As IFeatureClass = Nothing
                                    Dim pQueryFilter As IQueryFilter = Nothing
                                    ' Only the feature class is used; the decoded query filter is
                                    ' not applied, so the extent is that of the whole class.
                                    pGPUtils.DecodeFeatureLayer(m_Param, pFeatClass, pQueryFilter)
                                    Dim ds As IGeoDataset = CType(pFeatClass, IGeoDataset)
                                    Dim gpEnv As IGPEnvelope = New GPEnvelope
                                    gpEnv.Extent = ds.Extent
                                    pEnvValue = gpEnv
                                    pGPUtils.PackGPValue(pEnvValue, pEnvParam)
                                    ' Revalidate
                                    msgs = pGPUtils.InternalValidate(m_ParameterInfo, paramvalues, updateValues, True, envMgr)
                                End If
                            End If
                        End If
                    ElseIf i = 4 Then

                    Else

                        ' Only indices 5 and 6 reach this branch. For example, "-10" gives an
                        ' error on that parameter and "0" passes. Text that CDbl cannot convert
                        ' throws, which lands in the Catch below.
                        If CDbl(m_Param.GetAsText()) < 0 Then

                            msgs.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, gpParameter.DisplayName & ResourceLoader.GetString(153445))

                        End If

                    End If

                End If

            Next
            Return msgs


        Catch ex As Exception
            ' One error with the exception's description is added to whatever messages were
            ' gathered so far.
            msgs.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return msgs
        End Try
    End Function
    ''' <summary>
    ''' Reads every parameter by index, runs the overwrite and install checks, deletes an existing
    ''' output only after both pass, and creates the grid while a status dialog is shown.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim cellx As Double
        Dim buf As Double
        Dim m_WorkingSR As ISpatialReference = Nothing
        Dim m_ClipBox As IEnvelope = Nothing
        Dim bStatusShown As Boolean = False
        Try
            ' From here a local array of the passed values serves as the parameter array, so every
            ' Element(i) holds the user's value and the field keeps the definitions.
            Dim m_ParameterInfo As IArray = paramvalues

            ' get the output feature class
            Dim gpParameter As IGPParameter3 = m_ParameterInfo.Element(0)
            m_Param = gpParameter.Value
            If TypeOf m_Param Is IGPVariable Then
                ' Values in a model may arrive as variables; unpacking yields the underlying
                ' value, and the same step is repeated for each parameter below.
                m_Param = pGPUtils.UnpackGPValue(m_Param)
            End If
            Dim gpFCToFIX As String = m_Param.GetAsText
            ' The environment manager is cast to reach the overwrite-output setting.
            Dim pGPSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when overwrite is enabled, once the checks below
            ' have passed. Otherwise an error is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' The output is not deleted here; it is kept in pOutVal until the install checks have
            ' passed.
            If pGPUtils.Exists(m_Param) Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = m_Param
                Else
                    message.AddError(2, gpFCToFIX & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ' the spatial reference
            gpParameter = m_ParameterInfo.Element(1)
            m_Param = gpParameter.Value
            If TypeOf m_Param Is IGPVariable Then m_Param = pGPUtils.UnpackGPValue(m_Param)

            If m_Param.IsEmpty Then
                ' no spatial reference given: use an unknown coordinate system
                m_WorkingSR = New UnknownCoordinateSystem
            Else
                Dim gpsr As IGPSpatialReference = CType(m_Param, IGPSpatialReference)
                ' A supplied spatial reference is used as given for the new grid.
                m_WorkingSR = gpsr.SpatialReference

            End If


            ' the output geometry type
            gpParameter = m_ParameterInfo.Element(2)
            m_Param = gpParameter.Value
            If TypeOf m_Param Is IGPVariable Then
                m_Param = pGPUtils.UnpackGPValue(m_Param)
            End If


            Dim gptext As String = (m_Param.GetAsText())

            ' Anything other than the two domain strings falls back to the first one; for example,
            ' empty text becomes the string that Validate maps to polygons.
            If (gptext = ResourceLoader.GetString(9171)) Or (gptext = ResourceLoader.GetString(9338)) Then
            Else
                gptext = ResourceLoader.GetString(9171)
            End If
            ' get the extent

            Dim envelopeParam As IGPParameter3 = m_ParameterInfo.Element(4)
            Dim envelopeValue As IGPValue = envelopeParam.Value
            If (TypeOf envelopeValue Is IGPVariable) Then
                envelopeValue = pGPUtils.UnpackGPValue(envelopeValue)
            End If

            Dim gpEnvelopeValue As IGPEnvelope
            ' If the envelope is empty, m_ClipBox stays Nothing and is passed to CreateGrid that
            ' way.
            If (Not envelopeValue.IsEmpty) Then
                gpEnvelopeValue = envelopeValue
                m_ClipBox = gpEnvelopeValue.Extent
            End If

            gpParameter = m_ParameterInfo.Element(5)
            m_Param = gpParameter.Value
            If TypeOf m_Param Is IGPVariable Then m_Param = pGPUtils.UnpackGPValue(m_Param)
            ' CDbl converts the text using the current culture's number format.
            cellx = CDbl(m_Param.GetAsText)

            Dim gp5 As IGPParameter3 = m_ParameterInfo.Element(6)
            Dim gpbuff As IGPValue = gp5.Value
            If (TypeOf gpbuff Is IGPVariable) Then
                gpbuff = pGPUtils.UnpackGPValue(gpbuff)
            End If
            ' For example, a cell size of 100 with the second size left empty gives buf = 100.
            If gpbuff.IsEmpty = False Then
                buf = CDbl(gpbuff.GetAsText)
            Else
                buf = cellx
            End If

            ' Both checks run after every parameter is read but before the delete below, so a
            ' failed check leaves an existing output in place.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.ShowErrorMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If Not KeyTable.CheckValidInstall(KeyTable.GetLicenseLevel()) Then
                Call NativeMethods.ShowErrorMessage(ResourceLoader.GetString(148))
                Exit Sub

            End If


            ' The delete happens only after all checks pass, and a warning naming the output is
            ' added first.
            If pOutVal IsNot Nothing Then
                message.AddWarning(gpFCToFIX & ResourceLoader.GetString(153542))
                pGPUtils.Delete(pOutVal)
            End If

            Dim totalMsg As String = ResourceLoader.GetString(155425)
            Dim toolName As String = DisplayName
            Dim Vector As String = ResourceLoader.GetString(155480)
            Dim mVisible As Boolean = True
            Dim statusShown As Boolean = DialogHelper.UpdateStatus(Vector, toolName, mVisible)
            ' Set once the status dialog has been opened, so the Catch path knows it must close
            ' it.
            bStatusShown = True

            ' create the grid
            Dim outFC As IFeatureClass = FeatureClassFactory.CreateGrid(gpFCToFIX, m_ClipBox, m_WorkingSR, gptext, cellx, buf)

            ' On failure an error naming the tool is added, the status text is changed, and the
            ' dialog is then closed with a blank name and False, the same closing call used on
            ' success and in Catch.
            If outFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & toolName & totalMsg)
                Dim TextHandleName1 As String = ResourceLoader.GetString(54021)
                Dim Visible1 As Boolean = True
                DialogHelper.UpdateStatus(TextHandleName1, toolName, Visible1)

                Dim closeName1 As String = ResourceLoader.GetString(54036)
                Dim blank1 As String = ""
                Dim visible2 As Boolean = False
                DialogHelper.UpdateStatus(closeName1, blank1, visible2)
                Exit Sub

            End If

            ' On success the status text is updated and the dialog closed, and no message is
            ' added.
            Dim textName As String = ResourceLoader.GetString(54127)
            Dim textVisible As Boolean = True
            Dim Visiblestate As Boolean = DialogHelper.UpdateStatus(textName, toolName, textVisible)

            Dim closeName2 As String = ResourceLoader.GetString(54036)
            Dim blank2 As String = ""
            Dim visible As Boolean = False
            Dim HandleClosed As Boolean = DialogHelper.UpdateStatus(closeName2, blank2, visible)

        Catch
            ' Any exception in Execute is reported as one error with its description, and an
            ' opened status is closed on this path too.
            message.AddError(2, ResourceLoader.GetString(189034) & Err.Description)
            ' The dialog is closed only when it was opened, which avoids a close call for errors
            ' raised before the status step.
            If bStatusShown Then DialogHelper.UpdateStatus(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class


End Namespace
