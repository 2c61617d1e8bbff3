' Defines a geoprocessing tool that takes a point feature layer, an output feature class path, a
' tolerance distance and an optional boolean, and writes a polyline feature class built by
' PointConnectionTools.ETC_ConnectLinearPoints. ParameterInfo fixes the four parameters and their
' order, and both Validate and Execute read values by that position (0 input, 1 output, 2
' distance, 3 boolean). Validate caches the definitions in m_ParamTemplate, checks the distance,
' and gives the output parameter a polyline schema. Execute unpacks each value, handles an
' existing output, runs the license checks, and then runs the connection routine inside a progress
' dialog opened and closed through DialogHelper.checkInFeatureClass. The field gpGlobCurrentParam
' is shared scratch space that both methods overwrite for each parameter in turn.
Imports App

Namespace JalneVik
Public Class LORBEVANConnectUnstructuredPoints
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    ''' <summary>
    ''' Holds whichever parameter value is being processed at the moment; Validate and Execute both
    ''' reassign it for each index, so it carries no meaning between calls.
    ''' </summary>
    Private gpGlobCurrentParam As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions built once by ParameterInfo on the first Validate call and reused
    ''' afterwards, so their indices always match those of the runtime value array.
    ''' </summary>
    Private m_ParamTemplate As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One GPUtilities instance is shared by every method for packing, unpacking, existence checks,
    ''' deletion and layer decoding.
    ''' </summary>
    Private gputilConnUnstructPts As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The answer comes from NativeMethods.isETTool on every read, and the setter ignores
            ' whatever it is given.
            Return NativeMethods.isETTool()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.getTranslation(51343)
        End Get
    End Property
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.getToolFullName(139)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1550
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application's install directory with a translated file name
            ' appended directly, so that name must supply any separator itself.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.getTranslation(127195)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.getTranslation(154871)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.getTranslation(7310)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing makes the geoprocessing framework use its standard tool dialog.
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.getLicense; Execute makes a further key check
        ' of its own before it does any work.
        Return KeyTable.getLicense()
    End Function
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the parameters returns Nothing, and Validate then fails
            ' on m_ParamTemplate.Count and reports the failure through its own error handler.
            Try
                ' The order of the Add calls below sets the indices that Validate and Execute
                ' depend on, so inserting or reordering a parameter means updating both.
                Dim pParameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit

                Dim pInpFClassDom As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pInpFClassDom = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' only validate point layer
                pInpFClassDom.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                ' The input is a feature layer whose domain admits only point geometry, so the
                ' framework rejects a line or polygon layer before Execute runs.
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                pParam.Domain = pInpFClassDom
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.getTranslation(153949)
                pParam.Name = ResourceLoader.getTranslation(153976)
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)
                ' ----- Parameter output Feature Class -----

                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output starts as an empty DEFeatureClass, and Validate later fills in its
                ' shape type and fields once a path is entered.
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ResourceLoader.getTranslation(154003)
                pParam.Name = ResourceLoader.getTranslation(154044)
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)
                ' ----- Parameter numerical -----

                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The distance is a required double; its lower bound is enforced in Validate, not
                ' through a domain here.
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.getTranslation(154940)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.getTranslation(155096)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)
                ' ----- Parameter boolean -----

                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.getTranslation(155129)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.getTranslation(155152)
                ' A separate GPBoolean set to True is packed into the parameter so the optional
                ' flag defaults to checked when the user leaves it alone.
                Dim pbool As ESRI.ArcGIS.Geoprocessing.IGPBoolean = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass
                pbool.Value = True
                gputilConnUnstructPts.PackGPValue(pbool, pParam)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParameters.Add(pParam)
                Return pParameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim GpMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Dim pGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pOtherParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Try
            ' Called before any checks, on every Validate call.
            NativeMethods.releaseETDLL()
            ' Built lazily so that repeated Validate calls reuse a single set of definitions.
            If m_ParamTemplate Is Nothing Then m_ParamTemplate = ParameterInfo
            ' InternalValidate returns one message per parameter in the same order, which is why
            ' GetMessage(i) and ReplaceError(i, ...) below refer to the parameter with the same
            ' index.
            GpMessages = gputilConnUnstructPts.InternalValidate(m_ParamTemplate, paramvalues, updateValues, True, envMgr)
            For i As Integer = 0 To m_ParamTemplate.Count - 1
                pGPParam = CType(m_ParamTemplate.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pOtherParam = CType(paramvalues.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                gpGlobCurrentParam = gputilConnUnstructPts.UnpackGPValue(CObj(pOtherParam)) 'value of the param
                Dim mes As ESRI.ArcGIS.Geodatabase.IGPMessage = GpMessages.GetMessage(i)

                ' Empty values are skipped, so an unfilled parameter gets only the framework's own
                ' messages.
                If (Not gpGlobCurrentParam.IsEmpty) Then
                    If (i = 0) Then
                        If (gputilConnUnstructPts.Exists(gpGlobCurrentParam)) Then
                            Dim currentText As String = gpGlobCurrentParam.GetAsText
                            ' The path text is adjusted by padRightSimpleMark only when it
                            ' contains the translated mark, and the adjusted string is not passed
                            ' on from this branch.
                            If currentText.Contains(ResourceLoader.getTranslation(53818)) Then
                                currentText = PathNormalizer.padRightSimpleMark(currentText)
                            End If

                        End If

                    ElseIf (i = 1) Then
                        Dim outFC As String = gpGlobCurrentParam.GetAsText
                        If outFC.Contains(ResourceLoader.getTranslation(53818)) Then
                            outFC = PathNormalizer.padRightSimpleMark(outFC)
                        End If
                        ' An empty name from GetShapeFileName leaves the output parameter
                        ' untouched; otherwise the block below gives it a schema.
                        Dim nameFC As String = FieldHelper.GetShapeFileName(outFC)
                        If (Not nameFC = String.Empty) Then
                            Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
                            pFieldsEdit = New ESRI.ArcGIS.Geodatabase.Fields
                            ' Each field is added only when FindField reports -1, so the schema
                            ' holds at most one geometry field and one integer field under these
                            ' translated names.
                            Dim idx As Long = pFieldsEdit.FindField(ResourceLoader.getTranslation(54745))
                            If (idx = -1) Then
                                Dim pfieldnew As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pfieldnew.Name = ResourceLoader.getTranslation(54745)
                                pfieldnew.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
                                pFieldsEdit.AddField(pfieldnew)
                            End If
                            idx = pFieldsEdit.FindField(ResourceLoader.getTranslation(64580))
                            If idx = -1 Then
                                Dim pfieldnew As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pfieldnew.Name = ResourceLoader.getTranslation(64580)
                                pfieldnew.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pfieldnew)
                            End If
                            ' The value is cloned, and the copy is changed and packed back, so the
                            ' object read from paramvalues is never edited in place.
                            Dim cloneobj As ESRI.ArcGIS.esriSystem.IClone = gpGlobCurrentParam
                            Dim gpValue As ESRI.ArcGIS.Geodatabase.IGPValue = cloneobj.Clone
                            Dim pDEFC As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = gpValue
                            ' The output is declared as polylines even though the input holds
                            ' points, because the tool produces lines joining the points.
                            pDEFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                            Dim pdetabl As ESRI.ArcGIS.Geodatabase.IDETable = pDEFC
                            pdetabl.Fields = pFieldsEdit

                            gpValue = pdetabl
                            ' Packing the modified copy into the live parameter lets the framework
                            ' and later tools see the output's shape type and fields before
                            ' Execute runs.
                            gputilConnUnstructPts.PackGPValue(gpValue, pOtherParam)
                        End If
                    ElseIf (i = 2) Then
                        ' A value of -5 replaces message 2 with an error, while 0 passes; text
                        ' that CDbl cannot convert throws and lands in the Catch, which appends a
                        ' general error.
                        If CDbl(gpGlobCurrentParam.GetAsText) < 0 Then
                            GpMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.getTranslation(153445))
                        End If
                    ElseIf (i = 3) Then
                        ' boolean
                    End If
                End If
            Next i
            Return GpMessages
        Catch
            ' On any exception the messages collected so far are kept and one error holding
            ' Err.Description is added to them.
            GpMessages.AddError(2, ResourceLoader.getTranslation(153516) & Err.Description & ResourceLoader.getTranslation(153523))
            Return GpMessages
        End Try
    End Function
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel,
    ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager,
    ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Filled by reference through DecodeFeatureLayer.
        Dim fClassIn As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        ' Set just before the progress dialog opens, so the Catch closes that dialog only if it
        ' was actually opened.
        Dim bProgressOpen As Boolean = False
        Try
            ' A local array holds the runtime values, so any later Validate call in this
            ' instance still compares against the cached definitions.
            Dim gpParams As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim outFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pParamtoReadfromGui As ESRI.ArcGIS.Geoprocessing.IGPParameter = gpParams.Element(0)
            gpGlobCurrentParam = pParamtoReadfromGui.Value
            ' A value that arrives as a GP variable is unpacked to its underlying value first; the
            ' same step is repeated for every parameter below.
            If TypeOf (gpGlobCurrentParam) Is ESRI.ArcGIS.Geodatabase.IGPVariable Then gpGlobCurrentParam = gputilConnUnstructPts.UnpackGPValue(gpGlobCurrentParam)
            Dim qf As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            gputilConnUnstructPts.DecodeFeatureLayer(gpGlobCurrentParam, fClassIn, qf)
            pParamtoReadfromGui = gpParams.Element(1)
            gpGlobCurrentParam = pParamtoReadfromGui.Value
            If TypeOf (gpGlobCurrentParam) Is ESRI.ArcGIS.Geodatabase.IGPVariable Then gpGlobCurrentParam = gputilConnUnstructPts.UnpackGPValue(gpGlobCurrentParam)
            Dim strOutFC As String = gpGlobCurrentParam.GetAsText
            Dim gpEnvMgr_G As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = envMgr
            Dim pOutVal As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing
            ' If the output exists and overwrite is on, its value is remembered for deletion
            ' later; if overwrite is off, an error is added and the tool stops before reading the
            ' remaining parameters.
            If gputilConnUnstructPts.Exists(gpGlobCurrentParam) Then
                If gpEnvMgr_G.OverwriteOutput Then
                    pOutVal = gpGlobCurrentParam
                Else
                    message.AddError(2, strOutFC & ResourceLoader.getTranslation(153605))
                    Exit Sub
                End If
            End If
            pParamtoReadfromGui = gpParams.Element(2)
            gpGlobCurrentParam = pParamtoReadfromGui.Value
            If TypeOf (gpGlobCurrentParam) Is ESRI.ArcGIS.Geodatabase.IGPVariable Then gpGlobCurrentParam = gputilConnUnstructPts.UnpackGPValue(gpGlobCurrentParam)
            ' The distance is parsed again from text; Validate has already rejected negative
            ' values, but it is not checked here.
            Dim tolDistance As Double = CDbl(gpGlobCurrentParam.GetAsText)
            pParamtoReadfromGui = gpParams.Element(3)
            gpGlobCurrentParam = pParamtoReadfromGui.Value
            If TypeOf (gpGlobCurrentParam) Is ESRI.ArcGIS.Geodatabase.IGPVariable Then gpGlobCurrentParam = gputilConnUnstructPts.UnpackGPValue(gpGlobCurrentParam)
            ' The cast assumes parameter 3 holds a GPBoolean, which ParameterInfo guarantees by
            ' giving it a default of True.
            Dim gpbool As ESRI.ArcGIS.Geoprocessing.IGPBoolean = gpGlobCurrentParam
            Dim addDir As Boolean = gpbool.Value
            ' When this sum of lookup table entries is not 10, a message is shown and the tool
            ' returns without adding a GP error. An existing output is deleted only after this
            ' check and the next have passed.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim lok As Boolean = NativeMethods.showInvalidateMessage(ResourceLoader.getTranslation(148))
                Exit Sub
            End If
            ' This stops the tool the same way as the table check above, with a message box and no
            ' GP error added.
            If Not KeyTable.checkLicense(KeyTable.getLicenseKey()) Then
                Dim lok As Boolean = NativeMethods.showInvalidateMessage(ResourceLoader.getTranslation(148))
                Exit Sub
            End If

            ' The user is warned that an existing output is being replaced, and only then is it
            ' deleted, so it is removed before the new output is written.
            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutFC & ResourceLoader.getTranslation(153542))
                gputilConnUnstructPts.Delete(pOutVal)
            End If

            Dim sNewShapeFC As String = String.Empty
            ' add the caption
            Dim captionAlert As String = Me.DisplayName
            ' Opens the progress display with the tool's display name as its caption; the result
            ' is not used to decide whether to go on.
            Dim boolcontinue As Boolean = DialogHelper.checkInFeatureClass(ResourceLoader.getTranslation(54010), captionAlert, True)
            bProgressOpen = True
            ' The decoded input class, the output path text, the distance and the boolean flag go
            ' to the routine that builds and returns the output feature class.
            outFeatureClass = PointConnectionTools.ETC_ConnectLinearPoints(fClassIn, strOutFC, tolDistance, addDir)
            ' A Nothing result is reported as an error, after which the dialog shows a final
            ' status and is closed; that closing call with an empty caption and False also ends
            ' the success path and the Catch.
            If outFeatureClass Is Nothing Then
                message.AddError(2, ResourceLoader.getTranslation(153836) & captionAlert & sNewShapeFC)
                DialogHelper.checkInFeatureClass(ResourceLoader.getTranslation(54021), captionAlert, True)
                DialogHelper.checkInFeatureClass(ResourceLoader.getTranslation(54036), "", False)
                Exit Sub
            End If
            ' On success a completion status is shown before the dialog is closed.
            DialogHelper.checkInFeatureClass(ResourceLoader.getTranslation(54127), captionAlert, True)
            DialogHelper.checkInFeatureClass(ResourceLoader.getTranslation(54036), "", False)
        Catch
            ' The error includes Err.Description, and the dialog is closed only when bProgressOpen
            ' shows it was opened, so failures during parameter reading leave no dialog to close.
            message.AddError(2, ResourceLoader.getTranslation(154818) & Err.Description)
            If bProgressOpen Then DialogHelper.checkInFeatureClass(ResourceLoader.getTranslation(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
