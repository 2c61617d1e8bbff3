' Defines a geoprocessing tool that takes a point feature layer, a polyline feature layer, an
' output feature class and a distance, and passes them to OutputBuilder.CreatePerpendiculars to
' build a polyline output. ParameterInfo sets the parameter order, and Validate and Execute both
' read paramvalues by the same indexes 0 to 3, so reordering the definitions breaks both. Validate
' compares the inputs' spatial references, rejects a negative distance and builds the output
' schema by cloning the point input's fields and appending up to five more. Execute decodes the
' inputs again, handles overwrite, runs two key checks, deletes an old output and then runs the
' build between status display calls.
Imports App
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

Namespace JalneVik
''' <summary>
''' Geoprocessing tool that draws perpendicular lines from point features to polyline features. The
''' gpValue field is shared between Validate and Execute, so each method overwrites it before
''' reading. The parameters field holds only the definitions built in Validate.
''' </summary>
Public Class LORBEVANPerpendicularsToPolylines
    Implements IGPFunction
    Implements IGPToolBackground

    Private gpValue As IGPValue
    ''' <summary>
    ''' Filled lazily on the first Validate and reused afterwards. If ParameterInfo returns Nothing,
    ''' the loop's parameters.Count throws, the Catch reports an error, and the next Validate tries
    ''' to build the definitions again.
    ''' </summary>
    Private parameters As IArray
    ''' <summary>
    ''' One GPUtilities instance serves both Validate and Execute for unpacking, decoding, packing,
    ''' existence checks and deletion.
    ''' </summary>
    Private gpUtilities As New ESRI.ArcGIS.Geoprocessing.GPUtilities

    ''' <summary>
    ''' The getter reports NativeMethods.IsBackgroundEnabled on every read, and the empty setter
    ''' discards any value the host assigns.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Dim result As Boolean = NativeMethods.IsBackgroundEnabled()

            Return result
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName As String Implements IGPFunction.DisplayName
        Get
            Dim result As String = ResourceLoader.GetString(34151)

            Return result
        End Get
    End Property

    ''' <summary>
    ''' The name object comes from NameFactory rather than being built here.
    ''' </summary>
    Private ReadOnly Property IGPFunction_FullName As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Dim result As ESRI.ArcGIS.esriSystem.IName = NameFactory.CreateName(90)

            Return result
        End Get
    End Property

    ''' <summary>
    ''' The help topic id is a fixed constant paired with the help file below.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ContextMenu As Integer Implements IGPFunction.HelpContext
        Get
            Dim result As Integer = 1093

            Return result
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
        Get
            ' The application directory and the resource text are joined with no separator added,
            ' so the path is well formed only if one of the two supplies it.
            Dim result As String = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)

            Return result
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Dim result As String = ResourceLoader.GetString(179120)

            Return result
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
        Get
            Dim result As String = ResourceLoader.GetString(5233)

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Nothing is returned, so no custom dialog class is supplied for the tool.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Dim result As ESRI.ArcGIS.esriSystem.UID = Nothing

            Return result
        End Get
    End Property

    ''' <summary>
    ''' No parameter gets a custom renderer.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
        Dim result As Object = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Licensing is decided entirely by KeyTable.IsLicensed.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Dim result As Boolean = KeyTable.IsLicensed()

        Return result
    End Function

    ''' <summary>
    ''' Builds a new array on each read, in a fixed order: 0 point layer input, 1 polyline layer
    ''' input, 2 output feature class, 3 double distance. Any exception while building makes the
    ''' property return Nothing instead of a partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim parameterEdit As IGPParameterEdit
                Dim featureClassDomain As IGPFeatureClassDomain

                parameterEdit = New GPParameter
                featureClassDomain = New GPFeatureClassDomain
                ' The feature class domain limits parameter 0 to layers with point geometry.
                featureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                parameterEdit.DataType = New GPFeatureLayerType
                parameterEdit.Domain = featureClassDomain
                parameterEdit.Value = New GPFeatureLayer
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(153949)
                parameterEdit.Name = ResourceLoader.GetString(153976)
                parameterEdit.Enabled = True
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)

                parameterEdit = New GPParameter
                featureClassDomain = New GPFeatureClassDomain
                ' Parameter 1 accepts only polyline layers, the targets the perpendiculars are
                ' drawn to.
                featureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                parameterEdit.DataType = New GPFeatureLayerType
                parameterEdit.Domain = featureClassDomain
                parameterEdit.Value = New GPFeatureLayer
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(177355)
                parameterEdit.Name = ResourceLoader.GetString(177390)
                parameterEdit.Enabled = True
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)

                parameterEdit = New GPParameter
                ' The output has no domain, and Validate later packs its field schema and polyline
                ' shape type into the value.
                parameterEdit.DataType = New DEFeatureClassType
                parameterEdit.Value = New DEFeatureClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameterEdit.DisplayName = ResourceLoader.GetString(154003)
                parameterEdit.Enabled = True
                parameterEdit.Name = ResourceLoader.GetString(154044)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)

                parameterEdit = New GPParameter
                ' No range domain is set, so non-negative values are enforced only by the check in
                ' Validate.
                parameterEdit.DataType = New GPDoubleType
                parameterEdit.Value = New GPDouble
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ResourceLoader.GetString(179189)
                parameterEdit.Enabled = True
                parameterEdit.Name = ResourceLoader.GetString(156183)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)

                Return parameterArray
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs on each parameter change. The standard checks come first, then per-index checks that
    ''' replace that parameter's message. An early Return in the output branch skips the checks for
    ''' later indexes.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim firstClass As IFeatureClass = Nothing
        Dim secondClass As IFeatureClass = Nothing
        Dim messages As IGPMessages
        Dim gpMessage As IGPMessage
        messages = New ESRI.ArcGIS.Geodatabase.GPMessages

        Try
            Dim firstPath As String
            ' Called before any other work in every validation pass.
            NativeMethods.Initialize()
            If parameters Is Nothing Then parameters = IGPFunction_ParameterInfo
            ' InternalValidate returns one message per parameter, which is why the loop can fetch
            ' and replace messages by the same index.
            messages = gpUtilities.InternalValidate(parameters, paramvalues, updateValues, True, envMgr)

            ' Iterates over the definitions count, so paramvalues must hold at least four elements
            ' or Element throws into the Catch.
            For index As Integer = 0 To parameters.Count - 1
                Dim paramInfo = CType(parameters.Element(index), IGPParameter)
                Dim paramValue = CType(paramvalues.Element(index), IGPParameter)
                gpValue = gpUtilities.UnpackGPValue(paramValue)
                gpMessage = messages.GetMessage(index)

                ' Empty values are skipped, so an empty output leaves its schema untouched and an
                ' empty distance is not checked.
                If Not gpValue.IsEmpty Then
                    If index = 0 Then
                        ' firstClass is set only when layer 0 exists. If it does not, the spatial
                        ' reference comparison at index 1 is skipped.
                        If gpUtilities.Exists(gpValue) Then
                            firstPath = gpValue.GetAsText()
                            If firstPath.Contains(ResourceLoader.GetString(53818)) Then firstPath = PathNormalizer.Normalize(firstPath)
                            gpUtilities.DecodeFeatureLayer(gpValue, firstClass, Nothing)
                        End If
                    ElseIf index = 1 Then
                        If gpUtilities.Exists(gpValue) Then
                            Dim secondPath As String
                            secondPath = gpValue.GetAsText()
                            If secondPath.Contains(ResourceLoader.GetString(53818)) Then secondPath = PathNormalizer.Normalize(secondPath)
                            gpUtilities.DecodeFeatureLayer(gpValue, secondClass, Nothing)
                            ' Depends on index 0 being handled earlier in the same loop. With both
                            ' classes decoded, their spatial references are compared through
                            ' NativeMethods.
                            If Not firstClass Is Nothing Then
                                Dim geoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
                                geoDataset = firstClass
                                Dim firstReference As ISpatialReference
                                firstReference = geoDataset.SpatialReference
                                geoDataset = secondClass
                                Dim secondReference As ISpatialReference
                                secondReference = geoDataset.SpatialReference

                                ' The error is attached to the polyline parameter (index 1), not
                                ' to the point parameter.
                                If Not NativeMethods.AreSpatialReferencesEqual(firstReference, secondReference) Then messages.ReplaceError(index, esriGPMessageType.esriGPMessageTypeError, ResourceLoader.GetString(153277))
                            End If
                        End If

                    ElseIf index = 2 Then
                        Dim outputPath As String
                        Dim outputType As String
                        Dim cloneable As ESRI.ArcGIS.esriSystem.IClone
                        outputPath = gpValue.GetAsText()
                        If outputPath.Contains(ResourceLoader.GetString(53818)) Then outputPath = PathNormalizer.Normalize(outputPath)

                        ' FieldHelper classifies the output path. An empty result means the type
                        ' was not recognised, and the schema step is skipped without an error.
                        outputType = FieldHelper.GetOutputType(outputPath)

                        If outputType <> String.Empty Then

                            ' The schema source is taken from parameter 0 again and decoded as a
                            ' data element table, separate from firstClass. If decoding fails,
                            ' validation returns at once and the distance check never runs.
                            Dim firstParameter As IGPParameter = paramvalues.Element(0)
                            Dim firstValue As IGPValue = gpUtilities.UnpackGPValue(firstParameter)
                            Dim deTable As ESRI.ArcGIS.Geodatabase.IDETable = gpUtilities.DecodeDETable(firstValue)

                            If deTable Is Nothing Then Return messages
                            Dim inputFeatureClass = CType(deTable, IDEFeatureClass)

                            Dim fieldsEdit = CType(deTable.Fields, IFieldsEdit)

                            ' The fields are cloned so that adding fields below does not change
                            ' the input's own field description.
                            cloneable = fieldsEdit
                            Dim newFields As IFieldsEdit
                            newFields = cloneable.Clone
                            Dim adjustedFields As IFields = Nothing

                            ' Three output types are recognised. The first goes through
                            ' AdjustFields, the other two through a shape check and
                            ' AdjustFileFields, and any other non-empty type is reported as an
                            ' error on the output parameter.
                            If outputType = ResourceLoader.GetString(62093) Then
                                adjustedFields = FieldHelper.AdjustFields(CType(newFields, IFields), Nothing)
                            ElseIf outputType = ResourceLoader.GetString(66182) _
                                Or outputType = ResourceLoader.GetString(62112) Then
                                Dim shapeTypeMatches As Boolean
                                shapeTypeMatches = True

                                ' CheckShapeType reports whether a check applied, and it writes
                                ' the outcome into shapeTypeMatches. That flag starts as True, so
                                ' the error appears only when a check applied and found a
                                ' mismatch.
                                If FieldHelper.CheckShapeType(outputPath, shapeTypeMatches) Then
                                    If Not shapeTypeMatches Then
                                        messages.ReplaceError(index, esriGPMessageType.esriGPMessageTypeError, paramInfo.DisplayName & ResourceLoader.GetString(155214))
                                        Return messages
                                    End If
                                End If

                                adjustedFields = FieldHelper.AdjustFileFields(CType(newFields, IFields))
                            Else
                                messages.ReplaceError(index, esriGPMessageType.esriGPMessageTypeError, paramInfo.DisplayName & ResourceLoader.GetString(155366))
                                Return messages
                            End If

                            ' The adjusted field set replaces the clone only when an adjuster
                            ' returned one; otherwise the unadjusted clone is used.
                            If Not adjustedFields Is Nothing Then newFields = CType(adjustedFields, IFieldsEdit)

                            ' FindField returns -1 for a missing name. Each of the five fields
                            ' below is added only when absent, so an input field that already has
                            ' one of those names keeps its own type.
                            Dim fieldIndex As Long
                            fieldIndex = newFields.FindField(ResourceLoader.GetString(64580))

                            If fieldIndex = -1 Then
                                Dim newField As IFieldEdit
                                newField = New Field
                                newField.Name = ResourceLoader.GetString(64580)
                                ' This is the only appended field of integer type; the other four
                                ' appended fields are doubles.
                                newField.Type = esriFieldType.esriFieldTypeInteger
                                newFields.AddField(newField)
                            End If

                            fieldIndex = newFields.FindField(ResourceLoader.GetString(91182))

                            If fieldIndex = -1 Then
                                Dim newField As IFieldEdit
                                newField = New Field
                                newField.Name = ResourceLoader.GetString(91182)
                                newField.Type = esriFieldType.esriFieldTypeDouble
                                newFields.AddField(newField)
                            End If

                            fieldIndex = newFields.FindField(ResourceLoader.GetString(105351))

                            If fieldIndex = -1 Then
                                Dim newField As IFieldEdit
                                newField = New Field
                                newField.Name = ResourceLoader.GetString(105351)
                                newField.Type = esriFieldType.esriFieldTypeDouble
                                newFields.AddField(newField)
                            End If

                            fieldIndex = newFields.FindField(ResourceLoader.GetString(105364))

                            If fieldIndex = -1 Then
                                Dim newField As IFieldEdit
                                newField = New Field
                                newField.Name = ResourceLoader.GetString(105364)
                                newField.Type = esriFieldType.esriFieldTypeDouble
                                newFields.AddField(newField)
                            End If

                            fieldIndex = newFields.FindField(ResourceLoader.GetString(64635))

                            If fieldIndex = -1 Then
                                Dim newField As IFieldEdit
                                newField = New Field
                                newField.Name = ResourceLoader.GetString(64635)
                                newField.Type = esriFieldType.esriFieldTypeDouble
                                newFields.AddField(newField)
                            End If

                            ' The output description is cloned from the parameter's current value,
                            ' so the chosen name and location are kept while shape and fields are
                            ' replaced.
                            cloneable = gpValue

                            Dim outputFeatureClass = CType(cloneable.Clone, IDEFeatureClass)
                            ' The output is always marked polyline, even though its fields come
                            ' from the point input.
                            outputFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                            Dim outputTable = CType(outputFeatureClass, IDETable)
                            outputTable.Fields = newFields
                            ' Assigning the table interface back gives the same object as a
                            ' feature class for packing.
                            outputFeatureClass = outputTable
                            ' Packing into paramValue is what lets the host see the derived output
                            ' schema before Execute runs.
                            gpUtilities.PackGPValue(outputFeatureClass, paramValue)
                        End If

                    ElseIf index = 3 Then
                        Dim distance As Double
                        ' The text is converted to Double implicitly. Non-numeric text throws, and
                        ' the Catch reports it as a general validation error.
                        distance = gpValue.GetAsText()
                        ' Zero is accepted, since only values below zero raise an error; for
                        ' example -1 is rejected.
                        If distance < 0 Then messages.ReplaceError(index, esriGPMessageType.esriGPMessageTypeError, paramInfo.DisplayName & ResourceLoader.GetString(153445))
                    End If
                End If
            Next index

            Return messages
        Catch
            ' Messages already replaced earlier in the loop are kept, and the caught error is
            ' added alongside them.
            messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return messages
        End Try

    End Function

    ''' <summary>
    ''' Reads parameters 0 to 3 in order, decoding each one before any check runs. It then handles
    ''' an existing output, runs two key checks and builds the result between status display calls.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim distance As Double
        Dim firstClass As IFeatureClass = Nothing
        Dim resultClass As IFeatureClass
        Dim parameter As IGPParameter = Nothing
        Dim secondClass As IFeatureClass = Nothing

        Dim bProgressOpen As Boolean = False
        Try
            parameter = paramvalues.Element(0)
            gpValue = parameter.Value

            ' Only variable values are unpacked; direct values are used as they are.
            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If

            ' Both inputs are decoded into feature classes with no existence check here, relying
            ' on Validate having run.
            gpUtilities.DecodeFeatureLayer(gpValue, firstClass, Nothing)
            parameter = paramvalues.Element(1)
            gpValue = parameter.Value

            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If

            gpUtilities.DecodeFeatureLayer(gpValue, secondClass, Nothing)

            parameter = paramvalues.Element(2)
            gpValue = parameter.Value

            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If

            Dim outputPath As String
            outputPath = gpValue.GetAsText()
            Dim settings = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is allowed only when the environment permits overwriting. Its
            ' deletion is deferred until after both key checks, so a failed check leaves the old
            ' output in place.
            If gpUtilities.Exists(gpValue) Then
                If settings.OverwriteOutput Then
                    pOutVal = gpValue
                Else
                    message.AddError(2, outputPath & ResourceLoader.GetString(153605))
                    Return
                End If
            End If

            parameter = paramvalues.Element(3)
            gpValue = parameter.Value

            If TypeOf gpValue Is IGPVariable Then
                gpValue = gpUtilities.UnpackGPValue(gpValue)
            End If

            ' Implicit conversion again: text that does not parse throws, and the Catch turns it
            ' into an error message.
            distance = gpValue.GetAsText()

            ' Compares a sum of three LookupTables.Offsets entries with 10. On a mismatch a
            ' message box is shown and the method returns without adding any geoprocessing
            ' message.
            If (2 * LookupTables.Offsets(5)) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))

                Return
            End If

            ' The stored key must pass CheckKey. On failure the return is the same as above: a
            ' message box and no geoprocessing error.
            If Not KeyTable.CheckKey(KeyTable.ReadKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))

                Return
            End If

            ' The warning is logged before deletion so the run records that the old output was
            ' replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputPath & ResourceLoader.GetString(153542))
                gpUtilities.Delete(pOutVal)
            End If

            Dim toolName As String
            Dim failureText As String
            Dim statusKey As String
            failureText = ResourceLoader.GetString(155425)
            toolName = IGPFunction_DisplayName
            statusKey = ResourceLoader.GetString(155480)
            Dim statusFlag As Boolean
            statusFlag = True
            ' A True flag opens the status display. bProgressOpen is set right after, so the Catch
            ' closes the display only if it was actually opened.
            DialogHelper.ShowStatus(statusKey, toolName, statusFlag)
            bProgressOpen = True
            ' CreatePerpendiculars signals failure by returning Nothing rather than throwing.
            resultClass = OutputBuilder.CreatePerpendiculars(firstClass, secondClass, outputPath, distance)

            ' On failure an error is logged, a failure status is shown, and then the display is
            ' closed with a False flag and empty text.
            If resultClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & toolName & failureText)
                statusKey = ResourceLoader.GetString(54021)
                statusFlag = True
                DialogHelper.ShowStatus(statusKey, toolName, statusFlag)
                statusKey = ResourceLoader.GetString(54036)
                Dim emptyValue As String
                emptyValue = ""
                statusFlag = False
                DialogHelper.ShowStatus(statusKey, emptyValue, statusFlag)

                Return
            End If

            ' The success path uses the same two-call pattern: first a status update under the
            ' tool name, then closing the display.
            statusKey = ResourceLoader.GetString(54127)
            statusFlag = True
            DialogHelper.ShowStatus(statusKey, toolName, statusFlag)
            statusKey = ResourceLoader.GetString(54036)
            Dim emptyText As String
            emptyText = ""
            statusFlag = False
            DialogHelper.ShowStatus(statusKey, emptyText, statusFlag)
        Catch
            ' Any exception in Execute becomes one error message with Err.Description. If it
            ' happens after the status display has opened, that display is closed.
            message.AddError(2, ResourceLoader.GetString(179222) & Err.Description)
            If bProgressOpen Then DialogHelper.ShowStatus(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

End Class
End Namespace
