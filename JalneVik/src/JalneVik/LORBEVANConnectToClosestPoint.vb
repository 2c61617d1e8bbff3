' Exposes a geoprocessing tool that reads a point feature layer, a distance and an optional flag,
' and writes a polyline output feature class through
' PointConnectionTools.ET_ConnectToClosestPoint. ParameterInfo fixes the order of four parameters,
' and Validate and Execute both read them by that index. Validate runs the framework's internal
' checks, adds a negative-distance error and packs a derived polyline schema into the output
' value. Execute unpacks the values, enforces the overwrite setting, passes two gates, deletes any
' existing output and then runs the worker between log-file entries. The field paramvar is scratch
' state that both methods overwrite.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
''' <summary>
''' The ArcGIS framework creates and calls this class. The shared GPUtilities instance does all the
''' unpacking, packing, existence checks and deletion. The cached parameter array is filled lazily
''' by Validate on first use.
''' </summary>
Public Class LORBEVANConnectToClosestPoint
    Implements IGPFunction, IGPToolBackground
    ' Implements IGPFunction Interface to return information about this geoprocessing function.

    Dim paramvar As IGPValue
    ' A reference to the Parameter Array.
    Private [paramArray] As IArray
    ' A variable for the Geoprocessing Utilities object.
    Private m_gpUtilities As GPUtilities = New GPUtilities

#Region "IGPFunction Members"
    ''' <summary>
    ''' The setter is empty, so whatever the framework assigns is ignored, and the getter always
    ''' asks the native setting.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.GetBackgroundSetting()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            DisplayName = ResourceLoader.GetString(51646)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.AddNametoProject(140)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1500
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The resource string is appended straight to the application directory, so it must
            ' begin with its own path separator.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(154506)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(7371)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework use its standard parameter dialog.
            Return Nothing
        End Get
    End Property

#End Region

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing 'Use default renderer.
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The tool reports as licensed only once the key table has been initialized, independent
        ' of the extension check done later in Execute.
        Return KeyTable.IsInitialized()
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' The order of Add calls sets the indices 0 to 3 that Validate's Select Case and
            ' Execute's Element calls depend on, so reordering here breaks both.
            Try
                ' Get the parameters.
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array

                'Input Layer
                Dim parameter0 As IGPParameterEdit = New GPParameter
                ' The domain accepts only point geometry, so polygon or line layers are rejected
                ' by the framework before Validate's own checks run.
                Dim classes As IGPFeatureClassDomain = New GPFeatureClassDomain
                classes.AddType(esriGeometryType.esriGeometryPoint)

                With parameter0
                    .DataType = New GPFeatureLayerType
                    .Domain = classes
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(153949)
                    .Name = ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                parameterArray.Add(parameter0)


                'output feature
                Dim parameter1 As IGPParameterEdit = New GPParameter

                With parameter1
                    ' The output is declared as a generic data-element feature class, and Validate
                    ' later gives it its polyline shape type and fields.
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Name = ResourceLoader.GetString(154044)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                parameterArray.Add(parameter1)


                ' Neighborhood distance
                Dim parameter2 As IGPParameterEdit = New GPParameter

                With parameter2
                    ' This is declared as a plain double, and Validate adds the check that rejects
                    ' negative values.
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(154567)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(154723)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                parameterArray.Add(parameter2)


                'Restrict Connections To Same Layer
                Dim parameter3 As IGPParameterEdit = New GPParameter

                With parameter3
                    .DataType = New GPBooleanType
                    .Value = (New GPBoolean)
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(154740)

                    .Enabled = True
                    .Name = ResourceLoader.GetString(154779)
                    ' Only this parameter is optional, and Execute reads it through IGPBoolean,
                    ' which yields False when it is left unset.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArray.Add(parameter3)


                Return parameterArray

            Catch
                ' Any failure while building the parameters yields Nothing, and Validate's later
                ' use of Count then throws into its own Catch.
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Each message in the returned GPMessages lines up with the parameter at the same index, so
    ''' ReplaceError(counter, …) targets the matching parameter.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        Dim paramValuesLength As Integer
        Dim counter As Integer

        Dim updateParam As IGPParameter
        Dim newParamValueNEW As IGPParameter

        Dim paramValuesMessage As IGPMessage
        Dim validateMsg As IGPMessages = New GPMessages

        Try
            ' Native initialization happens on every validation pass, before any parameter work.
            NativeMethods.Initialize()

            'Make sure the params exist.
            If [paramArray] Is Nothing Then [paramArray] = ParameterInfo

            ' Internally validate each parameter.
            validateMsg = m_gpUtilities.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

            ' The loop walks the tool's own parameter list and assumes paramvalues has at least as
            ' many elements in the same order.
            paramValuesLength = [paramArray].Count

            'Query function to add additonal checks for each parameter.
            For counter = 0 To paramValuesLength - 1
                updateParam = [paramArray].Element(counter)
                newParamValueNEW = paramvalues.Element(counter)
                paramvar = m_gpUtilities.UnpackGPValue(newParamValueNEW)
                ' The message at this index comes from InternalValidate above, so the custom
                ' checks refine it rather than replacing the whole result.
                paramValuesMessage = validateMsg.GetMessage(counter)


                'Additional Checks
                'Check for Empty Value
                If Not paramvar.IsEmpty Then
                    Select Case counter
                        'Input Layer - Check to make sure input layer or table exists
                        Case 0
                            ' The layer's text is only normalized here, and no message is changed
                            ' for the input.
                            If m_gpUtilities.Exists(paramvar) Then
                                Dim inputFc As String = paramvar.GetAsText
                                If inputFc.Contains(ResourceLoader.GetString(53818)) Then inputFc = PathNormalizer.WorkspacePath(inputFc)
                            End If
                            'output feature class - check that feature class exists
                        Case 1
                            'Check if parameter has a value
                            Dim strOutFeatureClass As String = paramvar.GetAsText
                            ' The output path gets the same normalization as the input before its
                            ' feature-class name is extracted, and an empty name skips the schema
                            ' step.
                            If strOutFeatureClass.Contains(ResourceLoader.GetString(53818)) Then strOutFeatureClass = PathNormalizer.WorkspacePath(strOutFeatureClass)
                            Dim strFileName As String = FieldHelper.FeatureClassName(strOutFeatureClass)
                            If strFileName <> String.Empty Then
                                'DE-GDB
                                Dim OField As IFieldEdit
                                Dim outFldChk As Long
                                ' The collection is built from scratch each time. It holds one
                                ' geometry field, three integer fields and one double field, in
                                ' this order.
                                Dim fields1 As IFields = New Fields
                                Dim fieldsEditFC As IFieldsEdit = fields1
                                outFldChk = fields1.FindField(ResourceLoader.GetString(54745))
                                If outFldChk = -1 Then
                                    OField = New Field
                                    OField.Name = ResourceLoader.GetString(54745)
                                    OField.Type = esriFieldType.esriFieldTypeGeometry
                                    fieldsEditFC.AddField(OField)
                                End If
                                outFldChk = fields1.FindField(ResourceLoader.GetString(64580))
                                If outFldChk = -1 Then
                                    OField = New Field
                                    OField.Name = ResourceLoader.GetString(64580)
                                    OField.Type = esriFieldType.esriFieldTypeInteger
                                    fieldsEditFC.AddField(OField)
                                End If
                                outFldChk = fields1.FindField(ResourceLoader.GetString(64602))
                                If outFldChk = -1 Then
                                    OField = New Field
                                    OField.Name = ResourceLoader.GetString(64602)
                                    OField.Type = esriFieldType.esriFieldTypeInteger
                                    fieldsEditFC.AddField(OField)
                                End If
                                outFldChk = fields1.FindField(ResourceLoader.GetString(64624))
                                If outFldChk = -1 Then
                                    OField = New Field
                                    OField.Name = ResourceLoader.GetString(64624)
                                    OField.Type = esriFieldType.esriFieldTypeInteger
                                    fieldsEditFC.AddField(OField)
                                End If
                                outFldChk = fields1.FindField(ResourceLoader.GetString(64635))
                                If outFldChk = -1 Then
                                    OField = New Field
                                    OField.Name = ResourceLoader.GetString(64635)
                                    OField.Type = esriFieldType.esriFieldTypeDouble
                                    fieldsEditFC.AddField(OField)
                                End If

                                ' The value is cloned before editing so that the schema is set on
                                ' a copy, and the result is written back into the caller's
                                ' parameter only by PackGPValue.
                                Dim pClone1 As IClone = paramvar
                                Dim pouttempSearchValue = DirectCast(pClone1.Clone(), IGPValue)
                                Dim pDEFeatureClass1 As IDEFeatureClass = pouttempSearchValue
                                ' A polyline shape type makes the derived output show connecting
                                ' lines rather than the input's points.
                                pDEFeatureClass1.ShapeType = esriGeometryType.esriGeometryPolyline

                                Dim pvDETable As IDETable = pDEFeatureClass1
                                pvDETable.Fields = fields1
                                pouttempSearchValue = pvDETable
                                ' Packing the edited copy into the parameter lets downstream tools
                                ' and model builders see the output schema before Execute runs.
                                m_gpUtilities.PackGPValue(pouttempSearchValue, newParamValueNEW)


                            End If

                        ' The text is compared to zero through VB's implicit conversion. For
                        ' example, "-5" replaces the message with an error, while "0" or "12.5"
                        ' leave the internal result as it is.
                        Case 2
                            'When updating parameters, validate or change some of the derived values.
                            'Check if parameter has a value
                            If paramvar.GetAsText < 0 Then
                                validateMsg.ReplaceError(counter, 2, updateParam.DisplayName & ResourceLoader.GetString(153445))
                            End If
                    End Select
                End If
            Next counter

            ' Optional parameter 3 gets no extra check beyond the internal validation.
            Return validateMsg

        Catch ex As Exception
            ' Return error message if validation fails.
            validateMsg.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            ' Any exception in the loop, including a text that cannot be converted in case 2,
            ' yields a single error. That error is added alongside whatever messages were built
            ' before the failure.
            Return validateMsg
        End Try
    End Function

    ''' <summary>
    ''' Parameters are read in the same index order that ParameterInfo defines. Errors are reported
    ''' only through message, with Exit Sub or Return, and nothing is thrown to the framework.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim inputFC As IFeatureClass = Nothing
        Dim outputFCname As String
        Dim NeighborhoodDist As Double
        Dim bolRestrictClosestToSameLayer As Boolean
        Dim bLogOpen As Boolean = False

        Try
            '' Get the array of parameters
            Dim [paramArray] As IArray = paramvalues


            '' Get the input From the function arguments
            Dim inputParam As IGPParameter = [paramArray].Element(0)
            ' Each value may arrive as a variable when the tool runs inside a model, so every read
            ' is followed by an unpack step.
            paramvar = inputParam.Value

            'Handle parameters of type ParameterVariant
            If TypeOf paramvar Is IGPVariable Then
                paramvar = m_gpUtilities.UnpackGPValue(paramvar)
            End If

            '' Use the FeatureLayer associated with the Input Feature
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Decoding fills inputFC and a query filter, but only the feature class is passed to
            ' the worker.
            m_gpUtilities.DecodeFeatureLayer(paramvar, inputFC, pQueryFilter)

            '' Get the Output From the function arguments
            inputParam = [paramArray].Element(1)
            paramvar = inputParam.Value

            'Handle parameters of type ParameterVariant
            If TypeOf paramvar Is IGPVariable Then
                paramvar = m_gpUtilities.UnpackGPValue(paramvar)
            End If

            ' The output's full path text is both the name passed to the worker and the prefix of
            ' the messages below.
            outputFCname = paramvar.GetAsText

            Dim environmentManager As IGeoProcessorSettings = envMgr

            'Added check for Overwrite
            Dim pOutVal As IGPValue = Nothing
            ' Existing output is only recorded here and not deleted yet, so a run stopped by the
            ' later gates leaves it untouched.
            If m_gpUtilities.Exists(paramvar) = True Then
                If environmentManager.OverwriteOutput = True Then
                    pOutVal = paramvar
                Else
                    ' With overwriting off, an existing output stops the run before any other
                    ' parameter is read.
                    message.AddError(2, outputFCname & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ''Neighborhood distance
            inputParam = [paramArray].Element(2)
            paramvar = inputParam.Value

            'Handle parameters of type ParameterVariant
            If TypeOf paramvar Is IGPVariable Then
                paramvar = m_gpUtilities.UnpackGPValue(paramvar)
            End If

            ' CDbl depends on the current culture, so a text such as "1,5" is read by the locale's
            ' decimal rules.
            NeighborhoodDist = CDbl(paramvar.GetAsText)


            ''Restrict connections to same layer
            inputParam = [paramArray].Element(3)
            paramvar = inputParam.Value

            If TypeOf paramvar Is IGPVariable Then
                paramvar = m_gpUtilities.UnpackGPValue(paramvar)
            End If

            ' The cast assumes the unpacked value is an IGPBoolean.
            Dim bolRestrictSamp As IGPBoolean = paramvar
            bolRestrictClosestToSameLayer = bolRestrictSamp.Value

            ' Like the extension check after it, this gate shows a warning and ends the run
            ' without adding a geoprocessing message, and before the log is opened.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim NoShow As Boolean = NativeMethods.UserWarning(ResourceLoader.GetString(148))
                Exit Sub
            End If

            'Check if user has extension
            If KeyTable.CheckExtension(KeyTable.GetExtension()) = False Then
                ' A missing extension shows the same warning string as the gate above.
                NativeMethods.UserWarning(ResourceLoader.GetString(148))
                Return
            End If


            ' Deletion happens only after both gates pass, and it is reported as a warning rather
            ' than silently.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFCname & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            '' Do the work
            Dim strWS As String = String.Empty
            Dim strFunctionName As String = DisplayName
            ' Setting bLogOpen right after the first write lets the Catch block close the log only
            ' when an entry was actually opened.
            Call DialogHelper.WriteToLogFile(ResourceLoader.GetString(54010), strFunctionName, True)
            bLogOpen = True

            ' The worker returns Nothing to signal failure, and the tool never reads the returned
            ' feature class beyond that check.
            Dim pfOutputFC As IFeatureClass = PointConnectionTools.ET_ConnectToClosestPoint(inputFC, outputFCname, NeighborhoodDist, bolRestrictClosestToSameLayer)

            ' On failure the error and log entries are written, and the same closing line as the
            ' success path ends the log.
            If pfOutputFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & strFunctionName & strWS)
                Call DialogHelper.WriteToLogFile(ResourceLoader.GetString(54021), strFunctionName, True)
                Call DialogHelper.WriteToLogFile(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            '' ''Write to logfile. Errors go automatically to logfile
            Call DialogHelper.WriteToLogFile(ResourceLoader.GetString(54127), strFunctionName, True)
            ' Both the success and failure paths end the log with this same closing call and an
            ' empty name.
            Call DialogHelper.WriteToLogFile(ResourceLoader.GetString(54036), "", False)


        Catch
            ' Any exception in the run, including a failed cast or conversion, becomes a single
            ' error that carries the VB error description.
            message.AddError(2, ResourceLoader.GetString(154818) & Err.Description)
            ' The closing entry is written only if the opening entry was written, so a failure
            ' before logging leaves the log alone.
            If bLogOpen Then Call DialogHelper.WriteToLogFile(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub


End Class
End Namespace
