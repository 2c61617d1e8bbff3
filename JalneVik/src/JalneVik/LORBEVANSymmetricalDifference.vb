' Sets up a geoprocessing tool that takes two polygon layers, an output feature class and an XY
' tolerance, and writes the symmetrical difference of the two layers. ParameterInfo fixes the
' order of the four parameters, and both Validate and Execute read them by that index: 0 input, 1
' update, 2 output, 3 tolerance. Validate runs while the dialog is being edited. It derives a
' default tolerance from the first input, compares the spatial references of the two inputs, and
' builds the output schema so it is known before the tool runs. Execute unpacks the same values,
' applies overwrite and license checks, and then passes the work to
' FeatureMerger.SymmetricalDifference while updating the progressor labels. Both methods share the
' class-level gp utility object and the paraValue field.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports App



Namespace JalneVik
    Public Class LORBEVANSymmetricalDifference
        Implements IGPFunction, IGPToolBackground


        ''' <summary>
        ''' Holds the parameter definitions, cached by Validate from ParameterInfo on its first
        ''' call. Execute declares a local of the same name, so Execute never reads or changes this
        ''' field.
        ''' </summary>
        Dim pInArray As IArray
        ''' <summary>
        ''' Working slot for the parameter value currently being handled. Validate and Execute both
        ''' overwrite it at each step, so it only holds meaningful data right after it is assigned.
        ''' </summary>
        Dim paraValue As IGPValue


#Region " GPTool3 support"
        ''' <summary>
        ''' A single GPUtilities instance per tool object. It handles unpacking, packing, internal
        ''' validation, existence checks, decoding and deletion for both Validate and Execute.
        ''' </summary>
        Dim gp As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass

        'run in background 
        Public Property CanRunInBackground() As Boolean Implements Geoprocessing.IGPToolBackground.CanRunInBackground
            Get
                ' NativeMethods.RunInBackground alone decides whether background execution is
                ' allowed.
                Return NativeMethods.RunInBackground()
            End Get
            Set(ByVal value As Boolean)
                ' Assignments are discarded, so the host cannot override the getter's answer.
                Return
            End Set
        End Property

        Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return ResourceLoader.GetString(26296)
            End Get
        End Property

        Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                Return DirectCast(NameFactory.CreateFunctionName(71), IName)
            End Get
        End Property

        Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1130
            End Get
        End Property

        Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' The resource text is appended directly to the application directory with no
                ' separator in between, so it must supply its own leading separator to form a
                ' valid path.
                Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property

        Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(178017)
            End Get
        End Property

        Private ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                ' Fixed internal tool name. It is separate from the localized DisplayName returned
                ' above.
                Return "LORBEVANSymmetricalDifference"
            End Get
        End Property

        Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                ' Returning Nothing means no custom dialog, so the host builds its standard
                ' parameter dialog from ParameterInfo.
                Return Nothing
            End Get
        End Property

        Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Tool licensing is delegated to KeyTable. Execute still performs its own extension
            ' check before doing any work.
            Return KeyTable.IsToolLicensed()
        End Function

        Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                ' The order in which parameters are added sets the indices that Validate and
                ' Execute rely on. If any exception occurs, the property returns Nothing, and the
                ' later pInArray.Count call in Validate then ends in Validate's catch block.
                Try
                    Dim pArray As IArray = New ArrayClass
                    Dim pParam As IGPParameterEdit
                    Dim pFCDom As IGPFeatureClassDomain
                    'create the first input parameter (feature layer)
                    pParam = New GPParameter
                    pFCDom = New GPFeatureClassDomain
                    ' Restricting the domain to polygons makes the dialog reject point or line
                    ' layers for this parameter.
                    pFCDom.AddType(esriGeometryType.esriGeometryPolygon)
                    pParam.DataType = New GPFeatureLayerType
                    pParam.Domain = pFCDom
                    pParam.Value = New GPFeatureLayer
                    pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParam.DisplayName = "Input Polygon Features"
                    pParam.Enabled = True
                    pParam.Name = "Input_Features"
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParam)

                    'create the second input parameter
                    pParam = New GPParameter
                    pFCDom = New GPFeatureClassDomain
                    pFCDom.AddType(esriGeometryType.esriGeometryPolygon)
                    pParam.DataType = New GPFeatureLayerType
                    pParam.Domain = pFCDom
                    pParam.Value = New GPFeatureLayer
                    pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParam.DisplayName = "Update Polygon Features"
                    pParam.Enabled = True
                    pParam.Name = "Update_Features"
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParam)

                    'create the third parameter (output)
                    pParam = New GPParameter
                    ' The output is a data-element feature class, not a layer. Validate later
                    ' fills in its shape type and fields.
                    pParam.DataType = New DEFeatureClassType
                    pParam.Value = New DEFeatureClass
                    pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pParam.DisplayName = "Output_Features"
                    pParam.Enabled = True
                    pParam.Name = "Output_Features"
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParam)

                    'create the fourth parameter (double)
                    pParam = New GPParameter
                    pParam.DataType = New GPDoubleType
                    pParam.Value = New GPDouble
                    pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParam.DisplayName = "XY Tolerance"
                    pParam.Enabled = True
                    pParam.Name = "XY_Tolerance"
                    ' Although the tolerance is required, Validate fills it in from the first
                    ' input until the user edits it.
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParam)

                    Return pArray
                Catch e As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Runs InternalValidate first and then adds tool-specific checks per parameter, replacing
        ''' the message at the same index. Where possible it returns early with the messages
        ''' gathered so far. Any exception becomes a single severity-2 error.
        ''' </summary>
        Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim pC As Double
            Dim i As Integer

            Dim pInFClass As IFeatureClass = Nothing
            Dim pInFClass2 As IFeatureClass = Nothing


            Dim gpMessage As IGPMessage
            Dim gpMessages As IGPMessages = New GPMessages

            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                'Create the array of parameters if it does not exist
                If pInArray Is Nothing Then pInArray = ParameterInfo

                'running internal validate on parameters
                gpMessages = gp.InternalValidate(pInArray, paramvalues, updateValues, True, envMgr)

                ' Index order matters. Index 0 sets pInFClass and pC before index 1 compares
                ' spatial references and before index 3 checks the tolerance range against pC.
                For i = 0 To pInArray.Count - 1
                    Dim pParam As IGPParameter = pInArray.Element(i)
                    Dim pVarParam As IGPParameter = paramvalues.Element(i)
                    paraValue = gp.UnpackGPValue(pVarParam)

                    gpMessage = gpMessages.GetMessage(i)
                    ' When a value is empty, all custom checks are skipped and only the
                    ' InternalValidate message stands for that parameter.
                    If Not paraValue.IsEmpty Then
                        If i = 0 Then
                            'the first input feature class
                            If gp.Exists(paraValue) Then
                                Dim feature1 As String = paraValue.GetAsText
                                If feature1.Contains(".gdb") Then
                                    feature1 = PathNormalizer.GetNameOnly(feature1)
                                End If
                                ' DecodeFeatureLayer fills pInFClass through its ByRef argument,
                                ' and the spatial-reference check at index 1 uses it.
                                gp.DecodeFeatureLayer(paraValue, pInFClass, Nothing)

                                ' This default tolerance also serves as the baseline for the range
                                ' warnings on parameter 3. If the first input is empty or missing,
                                ' pC stays 0 and those range warnings are skipped.
                                pC = NativeMethods.GetDefaultTolerance(pInFClass)

                                'set default xy tolerance
                                Dim xy_Par As IGPParameter = paramvalues.Element(3)
                                If Not xy_Par.Altered Then 'add value only if not altered (not set to an existing value through a tool)
                                    Dim xy_Var As IGPValue = gp.UnpackGPValue(xy_Par)
                                    ' The tolerance is formatted with a resource-supplied format
                                    ' string before being stored as text in the parameter.
                                    Dim xy_msg As IGPMessage = xy_Var.SetAsText(pC.ToString(ResourceLoader.GetString(176148)))
                                    gp.PackGPValue(xy_Var, xy_Par)
                                    'run validate again to make sure the tolerance value stays the same
                                    gpMessages = gp.InternalValidate(pInArray, paramvalues, updateValues, True, envMgr)

                                End If
                            End If
                        ElseIf i = 1 Then 'the overlay feature class
                            If gp.Exists(paraValue) Then
                                Dim feature2 As String = paraValue.GetAsText
                                If feature2.Contains(".gdb") Then
                                    feature2 = PathNormalizer.GetNameOnly(feature2)
                                End If
                                gp.DecodeFeatureLayer(paraValue, pInFClass2, Nothing)

                                'check if both inputs are using the same spatial reference
                                If pInFClass IsNot Nothing Then
                                    Dim pGeoDs As IGeoDataset = DirectCast(pInFClass, IGeoDataset)
                                    Dim spatialRef1 As ISpatialReference = pGeoDs.SpatialReference
                                    pGeoDs = DirectCast(pInFClass2, IGeoDataset)
                                    Dim spatialRef2 As ISpatialReference = pGeoDs.SpatialReference
                                    If Not NativeMethods.SpatialReferencesMatch(spatialRef1, spatialRef2) Then
                                        ' A severity-2 error on parameter 1 blocks execution until
                                        ' both inputs share a spatial reference.
                                        gpMessages.ReplaceError(i, 2, "Spatial references of the two input layers do not match")
                                    End If
                                End If

                            End If
                        ElseIf i = 2 Then 'the output
                            Dim outputFileName = paraValue.GetAsText

                            If outputFileName.Contains(".gdb") Then
                                outputFileName = PathNormalizer.GetNameOnly(outputFileName)
                            End If
                            ' The returned label decides how the output fields are built. An empty
                            ' result skips schema building altogether.
                            Dim Path As String = FieldHelper.GetPathNoFilename(outputFileName)

                            'check if the output path complies with use conventions (in the scratch workspace, anything goes)
                            If Not Path = String.Empty Then
                                Dim pInParam As IGPParameter = paramvalues.Element(0)
                                Dim pVar As IGPValue = gp.UnpackGPValue(pInParam)
                                ' The output schema is based on the first input's data element. If
                                ' that cannot be decoded, the method returns at once, so parameter
                                ' 3 gets no range checks in this pass.
                                Dim pDEFC As IDETable = gp.DecodeDETable(pVar)

                                If pDEFC Is Nothing Then
                                    Return gpMessages
                                Else

                                    Dim pDEFC2 As IDEFeatureClass = DirectCast(pDEFC, IDEFeatureClass)
                                    Dim pFields As IFieldsEdit = pDEFC.Fields
                                    ' The fields are cloned so that later edits change only the
                                    ' output description and leave the input's schema untouched.
                                    Dim fieldClone As IClone = DirectCast(pFields, IClone)
                                    Dim pNewFields As IFieldsEdit = DirectCast(fieldClone.Clone, IFieldsEdit)
                                    Dim pFieldsNew As IFields = Nothing
                                    ' Only three labels are accepted. Any other non-empty path
                                    ' produces the illegal-path error and returns immediately.
                                    If Path = "In_Memory Feature Class" Then
                                        pFieldsNew = FieldHelper.GetOutputFields_ArcMap(DirectCast(pNewFields, IFields), Nothing)
                                    ElseIf Path = "Map Feature Class" Or Path = "Scratch Feature Class" Then
                                        Dim validated As Boolean = True
                                        ' A True result means the scratch check ran. If validated
                                        ' comes back False, no scratch workspace exists, so an
                                        ' error is raised and validation stops.
                                        If FieldHelper.ValidateInScratchWorkspace(outputFileName, validated) Then
                                            If validated = False Then
                                                gpMessages.ReplaceError(i, 2, pParam.DisplayName & ", No Scratch workspace was defined, please review")
                                                Return gpMessages
                                            End If
                                        End If
                                        pFieldsNew = FieldHelper.GetOutputFields_Scratch(DirectCast(pNewFields, IFields))
                                        ' scratch workspace validation handled by a separate class
                                    Else
                                        gpMessages.ReplaceError(i, 2, pParam.DisplayName & ", illegal output path, see help for use convention")
                                        Return gpMessages
                                    End If

                                    'if pFieldsNew isn't empty, then pNewFields is replaced by pFieldsNew
                                    If pFieldsNew IsNot Nothing Then
                                        pNewFields = DirectCast(pFieldsNew, IFieldsEdit)
                                    End If

                                    Dim pField As IFieldEdit
                                    ' FindField returns -1 when the name is absent. Only in that
                                    ' case is an integer field with the resource name added, so an
                                    ' input that already has the field keeps its own definition.
                                    Dim idxIDX As Long = pNewFields.FindField(ResourceLoader.GetString(173282))
                                    If idxIDX = -1 Then
                                        pField = New Field
                                        pField.Name = ResourceLoader.GetString(173282)
                                        pField.Type = esriFieldType.esriFieldTypeInteger
                                        pNewFields.AddField(pField)
                                    End If

                                    ' The output value is cloned, and the clone receives the first
                                    ' input's shape type and the new fields. The original
                                    ' parameter value is never edited in place.
                                    fieldClone = DirectCast(paraValue, IClone)
                                    Dim pDEFC_Clone As IGPValue = DirectCast(fieldClone.Clone, IGPValue)
                                    Dim pDEFC3 As IDEFeatureClass = DirectCast(pDEFC_Clone, IDEFeatureClass)
                                    pDEFC3.ShapeType = pDEFC2.ShapeType
                                    pDEFC = DirectCast(pDEFC3, IDETable)

                                    'assign new fields to outputDE:
                                    pDEFC.Fields = DirectCast(pNewFields, IFields)

                                    pDEFC_Clone = DirectCast(pDEFC, IGPValue)
                                    ' Packing the clone back into the output parameter makes the
                                    ' new schema visible to the host before Execute runs.
                                    gp.PackGPValue(pDEFC_Clone, pVarParam)
                                End If

                            End If

                        ElseIf i = 3 Then 'the double (can't be a negative number not bigger/smaller than the smallest/biggest possible values
                            ' The branches run in order, and only the first match fires. With pC =
                            ' 0.001: 200 exceeds pC*100000 = 100 and gives the first "too large"
                            ' warning; 0.000005 is under pC/100 = 0.00001 and gives "too small"; 5
                            ' exceeds pC*1000 = 1 and gives the second "too large"; 0.5 gives no
                            ' message.
                            If CDbl(paraValue.GetAsText) < 0.0 Then
                                gpMessages.ReplaceError(i, 2, pParam.DisplayName & " cannot be less than zero")
                            ElseIf CDbl(paraValue.GetAsText) = 0.0 Then
                                ' Zero is allowed and produces only a warning, not an error.
                                gpMessages.ReplaceWarning(i, "The XY Tolerance has been set to its default value of 0")
                            ElseIf (CDbl(paraValue.GetAsText) > (pC * 100000.0)) And pC <> 0 Then
                                gpMessages.ReplaceWarning(i, "The value of the XY Tolerance may be too large")
                            ElseIf (CDbl(paraValue.GetAsText) < (pC / 100.0)) And pC <> 0 Then
                                gpMessages.ReplaceWarning(i, "The value of the XY Tolerance may be too small")
                            ElseIf (CDbl(paraValue.GetAsText) > (pC * 1000.0)) And pC <> 0 Then
                                gpMessages.ReplaceWarning(i, "The value of the XY Tolerance  may be too large")
                            End If
                        End If
                    End If
                Next i
                ' Return any messages created during validation, included any messages returned by InternalValidate
                Return gpMessages

            Catch
                ' Any failure lands here, including CDbl throwing on tolerance text that is not
                ' numeric. The description comes from the VB Err object.
                gpMessages.AddError(2, "Error validating parameters: " & Err.Description & ". Please review your input and try again!")
                Return gpMessages
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Reads the four values by index, checks overwrite and licensing, deletes an existing
        ''' output only after those checks pass, then runs the overlay. Failures are reported in the
        ''' message list, and the progressor is closed if it was opened.
        ''' </summary>
        Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim pC As Double
            Dim pOutFClass As IFeatureClass
            Dim pInFClass As IFeatureClass = Nothing
            Dim pInFClass2 As IFeatureClass = Nothing
            Dim bProgressorShown As Boolean = False

            Try
                ' The execution values are read by index from a local pInArray; the field keeps
                ' the parameter definitions.
                Dim pInArray As IArray = paramvalues

                'handle the gp input for ArcGIS in-memory feature classes
                Dim pIGPParam As IGPParameter = DirectCast(pInArray.Element(0), IGPParameter)
                paraValue = pIGPParam.Value
                ' In a model, the parameter can hold a variable rather than a value, so it is
                ' unpacked to the underlying dataset first.
                If TypeOf paraValue Is IGPVariable Then
                    paraValue = gp.UnpackGPValue(paraValue)
                End If

                'handle the gp input for ArcGIS in-memory feature classes
                gp.DecodeFeatureLayer(paraValue, pInFClass, Nothing)

                pIGPParam = DirectCast(pInArray.Element(1), IGPParameter)
                paraValue = pIGPParam.Value
                If TypeOf paraValue Is IGPVariable Then
                    paraValue = gp.UnpackGPValue(paraValue)
                End If

                'handle the gp input for ArcGIS in-memory feature classes

                gp.DecodeFeatureLayer(paraValue, pInFClass2, Nothing)

                pIGPParam = DirectCast(pInArray.Element(2), IGPParameter)
                paraValue = pIGPParam.Value
                If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)
                Dim pOutFC As String = paraValue.GetAsText

                ' The environment manager is cast to IGeoProcessorSettings to read the
                ' OverwriteOutput setting.
                Dim pEnvMgr = DirectCast(envMgr, IGeoProcessorSettings)

                ' The existing output is deleted only when the OverwriteOutput environment setting
                ' is true, once the checks below have passed.
                Dim pOutVal As IGPValue = Nothing
                If gp.Exists(paraValue) Then
                    If pEnvMgr.OverwriteOutput Then
                        pOutVal = paraValue
                    Else
                        ' With overwrite turned off, an existing output stops the run before any
                        ' license check or deletion.
                        message.AddError(2, pOutFC & " already exists, please review the outputs and try again")
                        Exit Sub
                    End If
                End If

                pIGPParam = DirectCast(pInArray.Element(3), IGPParameter)
                paraValue = pIGPParam.Value
                If TypeOf paraValue Is IGPVariable Then paraValue = gp.UnpackGPValue(paraValue)

                ' CDbl parses the text using the current culture, matching the text Validate
                ' stored with its resource format.
                pC = CDbl(paraValue.GetAsText)

                'Check extension
                If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                    NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' A failed extension check is reported through NativeMethods.ShowLicenseMessage,
                ' not the message list, and the run stops before any data changes.
                If KeyTable.CheckExtensionLicense(KeyTable.Get3DAnalyst()) = False Then
                    NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' The old output is deleted only at this point, so if any earlier check fails, the
                ' existing data remains in place.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(pOutFC & " exists already, data will be overwritten")
                    gp.Delete(pOutVal)
                End If

                Dim strProgressor As String = "Performing Symmetrical difference between two feature layers  ...."
                Dim strTitle As String = Me.DisplayName
                Dim b As Boolean = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(155480), strTitle, True)
                ' This flag tells the catch block whether a closing progressor label is needed.
                bProgressorShown = True


                ' The tolerance goes straight to FeatureMerger.SymmetricalDifference, which
                ' signals failure by returning Nothing instead of a feature class.
                pOutFClass = FeatureMerger.SymmetricalDifference(pInFClass, pInFClass2, pOutFC, pC)
                If pOutFClass Is Nothing Then
                    message.AddError(2, ResourceLoader.GetString(153836) & strTitle & strProgressor)
                    ' The failure path shows its own label and then closes the progressor with the
                    ' same closing resource used by the success path.
                    b = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54021), strTitle, True)
                    b = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), "", False)
                    Exit Sub
                Else

                    'need to set the progress bar to notify the user of progress
                    b = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54127), strTitle, True)
                    b = DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), "", False)
                End If
            Catch ex As Exception
                ' Any exception is turned into a severity-2 error. The progressor is closed only
                ' if it had been opened.
                message.AddError(2, "Error executing function: " & Err.Description)
                If bProgressorShown Then DialogHelper.SetProgressorLabel(ResourceLoader.GetString(54036), "", False)

                Exit Sub

            End Try
        End Sub

    End Class
End Namespace
