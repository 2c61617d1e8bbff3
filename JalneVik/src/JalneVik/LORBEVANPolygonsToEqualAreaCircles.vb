' Implements a geoprocessing tool with two required parameters: a polygon feature layer as input
' and a feature class as output. Both Validate and Execute rely on that order, with the input at
' index 0 and the output at index 1. Validate caches the parameter list, runs the framework's
' standard checks and then derives the output schema from the input: it clones the input fields,
' adjusts them for the output workspace type, adds a double field if it is absent, and packs them
' into the output value with a polygon shape type. Execute decodes the input layer and resolves
' the output path. It then handles an existing output according to the overwrite setting and
' passes both to a builder call, reporting progress through status updates. The field
' FeatureclassIn is scratch state that both methods overwrite with whichever parameter value they
' are reading at the moment.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace JalneVik
    Public Class LORBEVANPolygonsToEqualAreaCircles
        Implements IGPFunction, IGPToolBackground

        ''' <summary>
        ''' Holds the most recently unpacked parameter value; Validate and Execute each load the
        ''' input and then the output into it, so its contents depend on which step ran last.
        ''' </summary>
        Private FeatureclassIn As IGPValue
        ''' <summary>
        ''' Parameter definitions taken from ParameterInfo on the first Validate call and reused on
        ''' later calls.
        ''' </summary>
        Private argsArray As IArray
        Private gputils As IGPUtilities = New GPUtilities

#Region "IGPFunction Members"
        ''' <summary>
        ''' The setter ignores assigned values, so every read returns the native check's current
        ''' answer.
        ''' </summary>
        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                Return App.NativeMethods.IsBackgroundProcessingEnabled()
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property
        Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return App.ResourceLoader.GetString(47866)
            End Get
        End Property
        Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                Return App.NameFactory.CreateName(123)
            End Get
        End Property
        Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1104
            End Get
        End Property
        Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                Return App.AppServices.ApplicationInstance.Info.DirectoryPath & App.ResourceLoader.GetString(127195)
            End Get
        End Property
        Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return App.ResourceLoader.GetString(174525)
            End Get
        End Property
        Private ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                Return App.ResourceLoader.GetString(6742)
            End Get
        End Property
        Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                'default dialog
                Return Nothing
            End Get
        End Property
        Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function
        Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            Return App.KeyTable.IsLicensed()
        End Function
        ''' <summary>
        ''' Builds a new array on each read; an exception while building returns Nothing rather than
        ''' a partial list.
        ''' </summary>
        Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                Dim [paramArray] As IArray

                Dim FeaturesIn, FeaturesOut As IGPParameterEdit
                Try
                    [paramArray] = New ArrayClass

                    'featureclassIn
                    FeaturesIn = New GPParameter
                    ' The domain admits only polygon feature classes into the input parameter.
                    Dim FeaturLayerType As New GPFeatureClassDomain
                    FeaturLayerType.AddType(esriGeometryType.esriGeometryPolygon)

                    FeaturesIn.DataType = New GPFeatureLayerType()
                    FeaturesIn.Domain = FeaturLayerType
                    FeaturesIn.Value = New GPFeatureLayer
                    FeaturesIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    FeaturesIn.DisplayName = App.ResourceLoader.GetString(153949)
                    FeaturesIn.Name = App.ResourceLoader.GetString(153976)
                    FeaturesIn.Enabled = True
                    FeaturesIn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    [paramArray].Add(FeaturesIn)

                    'FeaturclassOut 
                    FeaturesOut = New GPParameter
                    ' The output starts as an empty feature class value; Validate later sets its
                    ' shape type and fields.
                    FeaturesOut.DataType = New DEFeatureClassType
                    FeaturesOut.Value = New DEFeatureClass
                    FeaturesOut.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    FeaturesOut.DisplayName = App.ResourceLoader.GetString(154003)
                    FeaturesOut.Name = App.ResourceLoader.GetString(154044)
                    FeaturesOut.Enabled = True
                    FeaturesOut.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    [paramArray].Add(FeaturesOut)

                    Return [paramArray]
                Catch
                    Return Nothing
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Runs the framework's standard validation, then rebuilds the output schema from the input
        ''' whenever the output value is non-empty. Errors for rejected workspaces replace the
        ''' output parameter's message at index i with severity 2, and the loop stops at the first
        ''' such case.
        ''' </summary>
        Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim messagesInternal As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
            Try
                App.NativeMethods.Initialize()
                Dim gpParameter As IGPParameter
                Dim gpMessage As ESRI.ArcGIS.Geodatabase.IGPMessage
                ' The parameter list is built once and cached, so the message and value indexes
                ' below line up with the order ParameterInfo adds parameters in. Execute reads the
                ' runtime values from its own local array.
                If argsArray Is Nothing Then argsArray = Me.ParameterInfo
                ' The loop below reads these messages by parameter index i and may replace them
                ' with errors.
                messagesInternal = gputils.InternalValidate(argsArray, paramvalues, updateValues, True, envMgr)

                Dim i As Integer
                Dim lastIndex As Integer = (argsArray.Count - 1)
                For i = 0 To lastIndex
                    gpParameter = argsArray.Element(i)
                    FeatureclassIn = gputils.UnpackGPValue(paramvalues.Element(i))
                    gpMessage = messagesInternal.GetMessage(i)
                    ' Empty values are skipped, so an unset input or output causes no schema work.
                    If Not FeatureclassIn.IsEmpty Then
                        Dim tableOut As IDETable
                        Dim allFieldsOut As IFieldsEdit
                        Dim fieldToDel As IField
                        If i = 0 Then
                            If gputils.Exists(FeatureclassIn) Then
                                Dim valueStr As String = FeatureclassIn.GetAsText
                                If valueStr.Contains(App.ResourceLoader.GetString(53818)) Then
                                    valueStr = App.PathNormalizer.Normalize(valueStr)
                                End If
                            End If
                        ElseIf i = 1 Then
                            Dim valueStrOut As String = FeatureclassIn.GetAsText
                            If valueStrOut.Contains(App.ResourceLoader.GetString(53818)) Then
                                valueStrOut = App.PathNormalizer.Normalize(valueStrOut)
                            End If
                            ' The output path's workspace type decides how the cloned fields are
                            ' adjusted; an empty type string leaves the output value unchanged.
                            Dim eWorkspaceString As String = App.FieldHelper.GetWorkspaceType(valueStrOut)
                            If Not eWorkspaceString = String.Empty Then
                                Dim pValueIn As IGPParameter = paramvalues.Element(0)
                                Dim pValuea As IGPValue = gputils.UnpackGPValue(pValueIn)
                                Dim DEInputTable As IDETable = gputils.DecodeDETable(pValuea)
                                ' Without a decodable input table there are no fields to copy, so
                                ' the loop ends and the messages gathered so far are returned.
                                If DEInputTable Is Nothing Then Exit For
                                Dim Infc As IDEFeatureClass = DEInputTable

                                allFieldsOut = DEInputTable.Fields

                                ' The input fields are cloned so that the adjustments and the
                                ' added field below do not change the input's own field set.
                                Dim cloneFieldsOut As IClone = CType(allFieldsOut, ESRI.ArcGIS.esriSystem.IClone)
                                Dim dataFields As IFieldsEdit = CType(cloneFieldsOut.Clone, IFieldsEdit)
                                Dim fields As IFields = Nothing
                                ' One workspace-type string selects the shapefile rules and two
                                ' others select the geodatabase rules; any other type puts an
                                ' error on the output parameter and ends the loop.
                                If (eWorkspaceString = App.ResourceLoader.GetString(62093)) Then
                                    fields = App.FieldHelper.AdjustFieldsForShapefile(CType(dataFields, IFields), Nothing)

                                ElseIf eWorkspaceString = App.ResourceLoader.GetString(66182) Or eWorkspaceString = App.ResourceLoader.GetString(62112) Then
                                    ' bisVersioned starts True, so a TryGetVersioned call that
                                    ' returns False leaves it True and falls through to the
                                    ' geodatabase adjustment. Only a successful call that reports
                                    ' False stops validation with an error.
                                    Dim bisVersioned As Boolean = True
                                    If App.FieldHelper.TryGetVersioned(valueStrOut, bisVersioned) Then
                                        If bisVersioned = False Then
                                            messagesInternal.ReplaceError(i, 2, gpParameter.DisplayName + App.ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If

                                    fields = App.FieldHelper.AdjustFieldsForGeodatabase(CType(dataFields, IFields))
                                Else
                                    messagesInternal.ReplaceError(i, 2, gpParameter.DisplayName + App.ResourceLoader.GetString(155366))
                                    Exit For
                                End If
                                ' If the adjusting helper returned Nothing, the unadjusted clone
                                ' is kept.
                                If Not fields Is Nothing Then
                                    dataFields = fields
                                End If
                                ' The extra double field is added only when no field of that name
                                ' exists, so an input that already has it keeps a single copy.
                                Dim idxCircleID As Long = dataFields.FindField(App.ResourceLoader.GetString(87631))
                                If idxCircleID = -1 Then
                                    fieldToDel = New Field
                                    CType(fieldToDel, IFieldEdit).Name = App.ResourceLoader.GetString(87631)
                                    CType(fieldToDel, IFieldEdit).Type = esriFieldType.esriFieldTypeDouble
                                    dataFields.AddField(fieldToDel)
                                End If
                                ' The output value is cloned before being changed; its shape type
                                ' and fields are then set and it is packed back into the output
                                ' parameter, so that parameter carries the derived schema.
                                Dim cloneIn As IClone = CType(FeatureclassIn, IClone)
                                Dim FeatureclassOut As IGPValue = cloneIn.Clone

                                Dim infcOut As IDEFeatureClass = FeatureclassOut
                                infcOut.ShapeType = esriGeometryType.esriGeometryPolygon
                                tableOut = infcOut
                                tableOut.Fields = dataFields
                                FeatureclassOut = tableOut
                                gputils.PackGPValue(FeatureclassOut, paramvalues.Element(i))

                            End If
                        End If
                    End If
                Next i
                Return messagesInternal
            Catch
                ' Any exception adds one error that wraps Err.Description, and the messages
                ' gathered so far are still returned.
                messagesInternal.AddError(2, App.ResourceLoader.GetString(153516) & Err.Description & App.ResourceLoader.GetString(153523))
                Return messagesInternal
            End Try
        End Function
        ''' <summary>
        ''' Reads the input and output by the same indexes that ParameterInfo uses, then creates the
        ''' output through a builder call. Failures are reported through message rather than thrown
        ''' out of the method.
        ''' </summary>
        Private Sub Execute(ByVal paramvalues As IArray, ByVal TrackCancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim infeatureclass As IFeatureClass = Nothing
            Dim gpParam As IGPParameter
            Dim MaxDistance As String
            Dim bStatusShown As Boolean = False
            Try
                Dim argsArray As IArray = paramvalues

                gpParam = CType(argsArray.Element(0), IGPParameter)
                FeatureclassIn = gpParam.Value

                ' A value bound to a variable is unpacked so that the actual layer behind it is
                ' decoded.
                If TypeOf (FeatureclassIn) Is IGPVariable Then
                    FeatureclassIn = gputils.UnpackGPValue(FeatureclassIn)
                End If

                Dim qFilter As IQueryFilter = Nothing
                ' DecodeFeatureLayer fills infeatureclass by reference; the builder call below
                ' uses that feature class.
                gputils.DecodeFeatureLayer(FeatureclassIn, infeatureclass, qFilter)

                gpParam = CType(argsArray.Element(1), IGPParameter)
                FeatureclassIn = gpParam.Value

                ' The same unpacking is applied to the output value before its text is read.
                If TypeOf (FeatureclassIn) Is IGPVariable Then
                    FeatureclassIn = gputils.UnpackGPValue(FeatureclassIn)
                End If
                ' MaxDistance holds the output parameter's text. It serves as the output path for
                ' the builder call and as the prefix of the existence messages.
                MaxDistance = FeatureclassIn.GetAsText()
                Dim gpSettings As IGeoProcessorSettings
                gpSettings = CType(envMgr, IGeoProcessorSettings)

                ' An existing output is deleted only when overwrite is on, with a warning, once
                ' the checks below have passed. Otherwise an error is added and the run stops.
                Dim pOutVal As IGPValue = Nothing
                If gputils.Exists(FeatureclassIn) Then
                    If gpSettings.OverwriteOutput Then
                        pOutVal = FeatureclassIn
                    Else
                        message.AddError(2, MaxDistance & App.ResourceLoader.GetString(153605))
                        Exit Sub
                    End If
                End If

                ' These two checks run after the existence test but before the delete, so if
                ' either fails, an existing output is left in place and only a message is shown.
                If Not (2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10) Then
                    App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                    Exit Sub
                End If
                If Not App.KeyTable.ValidateKey(App.KeyTable.GetKey()) Then
                    App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                    Exit Sub
                End If
                If pOutVal IsNot Nothing Then
                    message.AddWarning(MaxDistance & App.ResourceLoader.GetString(153542))
                    gputils.Delete(pOutVal)
                End If

                Dim errorMessage As String = App.ResourceLoader.GetString(155425)
                Dim toolName As String = Me.DisplayName
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(155480), toolName, True)
                ' Records that the status display was opened, so the handler below closes it only
                ' in that case.
                bStatusShown = True

                ' The builder receives the input feature class, the output path text, three
                ' resource strings and zero. A Nothing result counts as failure and is reported as
                ' an error, followed by a status update and the closing call.
                Dim FeatureclassOut2 As IFeatureClass = App.FeatureClassBuilder2.CreateEqualAreaCircles(infeatureclass, MaxDistance, App.ResourceLoader.GetString(54199), App.ResourceLoader.GetString(55993), App.ResourceLoader.GetString(55550), 0)
                If FeatureclassOut2 Is Nothing Then
                    message.AddError(2, App.ResourceLoader.GetString(153836) & toolName & errorMessage)
                    App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54021), toolName, True)
                    App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
                    Exit Sub
                End If
                ' On success a completion status is shown, and the display is then closed with the
                ' same final call used on the failure path.
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54127), toolName, True)
                App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)

            Catch
                ' Any exception becomes one error carrying Err.Description, and the status display
                ' is closed only if it was opened earlier.
                message.AddError(2, App.ResourceLoader.GetString(173142) & Err.Description)
                If bStatusShown Then App.DialogHelper.UpdateStatus(App.ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub

#End Region

    End Class
End Namespace
