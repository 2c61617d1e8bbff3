' Defines a geoprocessing tool that builds a new output feature class from an input feature layer
' by handing it to App.BufferBuilder.ScaleShapes, together with two required doubles and a
' reference point. The reference point comes either from an optional point layer or from two
' optional doubles. ParameterInfo defines seven parameters in a fixed order, and Validate and
' Execute both read values by those same positions: 0 input layer, 1 output class, 2 and 3
' required doubles, 4 point layer, 5 and 6 optional doubles. Validate caches the definitions and,
' when the output path names a known workspace type, writes a planned schema onto the output
' value. Execute unpacks the values, checks the overwrite, reference-point and key conditions,
' deletes an allowed existing output, and runs ScaleShapes while a progress dialog is shown.
Namespace JalneVik
''' <summary>
''' IGPFunction lets the geoprocessing framework list, validate and run the tool; IGPToolBackground
''' reports whether it may run in the background.
''' </summary>
Public Class LORBEVANScaleShapes
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    ''' <summary>
    ''' Scratch slot for the most recently unpacked parameter value; Validate and Execute both
    ''' overwrite it at each step, so it only means something right after it is set.
    ''' </summary>
    Private pval As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions, filled by Validate on first use and kept for later calls; Execute
    ''' declares a local of the same name, so it never reads or changes this field.
    ''' </summary>
    Private pparams As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One GPUtilities instance serves all unpacking, existence tests, layer decoding, packing and
    ''' deleting for this tool object.
    ''' </summary>
    Private m_GPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass()

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' Whether background running is allowed is decided by NativeMethods each time; the
            ' setter discards any assigned value, so the framework cannot change the answer.
            Return App.NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Also used by Execute as the progress dialog title and inside the failure error text.
            Return App.ResourceLoader.GetString(49706)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim name As ESRI.ArcGIS.esriSystem.IName = Nothing
            ' The object from CreateName is cast to IName, so any other object type raises
            ' InvalidCastException here.
            name = CType(App.NameFactory.CreateName(130), ESRI.ArcGIS.esriSystem.IName)
            Return name
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed help context number, read together with HelpFile.
            Return 1114
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The directory path and the resource string are joined with no separator added here,
            ' so the resource text must supply one if it is needed.
            Return App.AppServices.ApplicationInstance.Info.DirectoryPath & App.ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return App.ResourceLoader.GetString(159794)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return App.ResourceLoader.GetString(7055)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing leaves the framework to use its default parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is delegated to KeyTable; Execute separately validates the key before doing
        ' any work.
        Dim return_IsLicensedAs As Boolean = App.KeyTable.IsLicensed()
        Return return_IsLicensedAs
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A new array is built on every read; if anything throws, Nothing is returned, and
            ' Validate then fails on pparams.Count and reports it through its own Catch.
            Try
                ' The order of Add calls fixes the indices that Validate and Execute use, so
                ' inserting or reordering parameters means updating both methods.
                Dim m_Params As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass()
                Dim featureClassDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                ' Index 0: the required input feature layer, with no geometry domain, so any shape
                ' type is accepted.
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                With parameter
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass()
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = App.ResourceLoader.GetString(159041)
                    .Name = App.ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                End With
                m_Params.Add(parameter)

                ' Index 1: the required output feature class, whose value Validate replaces with
                ' the planned schema.
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                With parameter
                    .DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass()
                    .Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = App.ResourceLoader.GetString(154003)
                    .Name = App.ResourceLoader.GetString(154044)
                    .Enabled = True
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                End With
                m_Params.Add(parameter)

                ' Index 2: required double that Execute converts with CDbl into xVal.
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                With parameter
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = App.ResourceLoader.GetString(159835)
                    .Enabled = True
                    .Name = App.ResourceLoader.GetString(159850)
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                End With
                m_Params.Add(parameter)

                ' Index 3: required double that Execute converts with CDbl into yVal.
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                With parameter
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = App.ResourceLoader.GetString(159865)
                    .Enabled = True
                    .Name = App.ResourceLoader.GetString(159880)
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                End With
                m_Params.Add(parameter)

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                ' The domain limits index 4 to point feature classes.
                featureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass()
                featureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                With parameter
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass()
                    .Domain = featureClassDomain
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = App.ResourceLoader.GetString(159543)
                    .Name = App.ResourceLoader.GetString(159642)
                    .Enabled = True
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                End With
                m_Params.Add(parameter)

                ' Indices 5 and 6 are optional doubles; Execute treats each as given only when its
                ' text passes IsNumeric.
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                With parameter
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = App.ResourceLoader.GetString(159683)
                    .Enabled = True
                    .Name = App.ResourceLoader.GetString(159700)
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                End With
                m_Params.Add(parameter)

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                With parameter
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass()
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = App.ResourceLoader.GetString(159717)
                    .Enabled = True
                    .Name = App.ResourceLoader.GetString(159734)
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                End With
                m_Params.Add(parameter)

                Return m_Params
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Framework checks come first, then custom handling only for index 0 (decode the input) and
    ''' index 1 (build the output schema); the other indices get no extra checks.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim indexFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pmsg As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim messages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass()

        Try
            ' Native setup runs before any parameter work on every validation.
            App.NativeMethods.Initialize()
            Dim queryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
            ' Definitions are built once per tool object and reused on later calls.
            If (pparams Is Nothing) Then
                pparams = Me.IGPFunction_ParameterInfo
            End If

            ' InternalValidate returns one message per parameter, which the loop fetches with
            ' GetMessage(i) and may replace with its own errors.
            messages = m_GPUtilities.InternalValidate(pparams, paramvalues, updateValues, True, envMgr)

            ' The loop indexes paramvalues by the same positions as pparams, so it expects both
            ' arrays to be the same length.
            For i As Integer = 0 To pparams.Count - 1
                Dim paramret As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                Dim paramvar As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(paramvalues.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pval = m_GPUtilities.UnpackGPValue(paramvar)
                pmsg = messages.GetMessage(i)

                ' Empty values are skipped, so an unset output or empty optional parameter gets no
                ' custom handling.
                If Not pval.IsEmpty Then
                    If i = 0 Then
                        ' Only an input that exists is decoded; a missing one is not touched here.
                        If m_GPUtilities.Exists(pval) Then
                            Dim fLayerName As String = pval.GetAsText()
                            If fLayerName.Contains(App.ResourceLoader.GetString(53818)) Then
                                fLayerName = App.PathNormalizer.Normalize(fLayerName)
                            End If
                            queryFilter = Nothing
                            m_GPUtilities.DecodeFeatureLayer(pval, indexFC, queryFilter)
                        End If
                    ElseIf i = 1 Then
                        ' Paths containing the marker string are normalized before the workspace
                        ' type is looked up; an empty type string means unrecognized, and no
                        ' schema is built.
                        Dim fcName As String = pval.GetAsText()
                        If fcName.Contains(App.ResourceLoader.GetString(53818)) Then
                            fcName = App.PathNormalizer.Normalize(fcName)
                        End If
                        Dim pName As String = App.FieldHelper.GetWorkspaceType(fcName)
                        If pName <> "" Then
                            ' The output schema is taken from the index 0 input; if that input
                            ' does not decode as a DE table, Exit For ends the loop and the
                            ' messages gathered so far are returned.
                            Dim param2 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                            Dim gpVal2 As ESRI.ArcGIS.Geodatabase.IGPValue = m_GPUtilities.UnpackGPValue(param2)
                            Dim deTable As ESRI.ArcGIS.Geodatabase.IDETable = m_GPUtilities.DecodeDETable(gpVal2)
                            If deTable Is Nothing Then Exit For
                            Dim pDEFC As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = CType(deTable, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                            ' The input fields are cloned so that adding fields for the output
                            ' never alters the input's own field set.
                            Dim pCloneFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(deTable.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            Dim clone As ESRI.ArcGIS.esriSystem.IClone = CType(pCloneFields, ESRI.ArcGIS.esriSystem.IClone)
                            Dim pFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(CType(clone.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit), ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            Dim pNewFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                            ' Three workspace kinds are handled: the first gets PrepareFields; the
                            ' two others are checked with CheckWorkspace, then get
                            ' PrepareGdbFields; any other type gets a severity-2 error on this
                            ' parameter.
                            If pName = App.ResourceLoader.GetString(62093) Then
                                pNewFields = App.FieldHelper.PrepareFields(CType(pFields, ESRI.ArcGIS.Geodatabase.IFields), Nothing)
                            ElseIf pName = App.ResourceLoader.GetString(66182) Or pName = App.ResourceLoader.GetString(62112) Then
                                Dim verify As Boolean = True
                                ' When CheckWorkspace returns True but clears verify, the
                                ' parameter gets an error and validation stops.
                                If App.FieldHelper.CheckWorkspace(fcName, verify) Then
                                    If verify = False Then
                                        messages.ReplaceError(i, 2, paramret.DisplayName & App.ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pNewFields = App.FieldHelper.PrepareGdbFields(CType(pFields, ESRI.ArcGIS.Geodatabase.IFields))
                            Else
                                messages.ReplaceError(i, 2, paramret.DisplayName & App.ResourceLoader.GetString(155366))
                            End If
                            ' When no preparation step returned fields, the cloned input fields
                            ' are kept as they are, and the schema is still written below.
                            If pNewFields IsNot Nothing Then
                                pFields = CType(pNewFields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            End If
                            ' FindField returns -1 when the named field is missing; for example,
                            ' an input without it gives an output schema of its cloned fields plus
                            ' one integer field at the end.
                            Dim pFrameID As Long = pFields.FindField(App.ResourceLoader.GetString(64580))
                            If pFrameID = -1 Then
                                Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFieldEdit.Name = App.ResourceLoader.GetString(64580)
                                pFieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pFields.AddField(pFieldEdit)
                            End If
                            ' The output value is cloned, given the input's shape type and the
                            ' prepared fields, then packed back into paramvar, so the framework
                            ' sees the planned output schema.
                            Dim pClone2 As ESRI.ArcGIS.esriSystem.IClone = CType(pval, ESRI.ArcGIS.esriSystem.IClone)
                            Dim pGPVal As ESRI.ArcGIS.Geodatabase.IGPValue = CType(pClone2.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
                            Dim pMemoryDEFC As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = CType(pGPVal, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                            pMemoryDEFC.ShapeType = pDEFC.ShapeType
                            Dim pMemoryDETable As ESRI.ArcGIS.Geodatabase.IDETable = CType(pMemoryDEFC, ESRI.ArcGIS.Geodatabase.IDETable)
                            pMemoryDETable.Fields = CType(pFields, ESRI.ArcGIS.Geodatabase.IFields)
                            pGPVal = CType(pMemoryDETable, ESRI.ArcGIS.Geodatabase.IGPValue)
                            m_GPUtilities.PackGPValue(pGPVal, paramvar)
                        End If
                    ElseIf i = 2 Then

                    ElseIf i = 3 Then

                    ElseIf i = 4 Then

                    ElseIf i = 5 Then

                    ElseIf (i = 6) Then

                    End If
                End If
            Next
            Return messages
        Catch
            ' Any exception becomes a single severity-2 error with Err.Description placed between
            ' two resource strings, added to whatever messages exist so far.
            messages.AddError(2, App.ResourceLoader.GetString(153516) + Err.Description + App.ResourceLoader.GetString(153523))
            Return messages
        End Try
    End Function

    ' Main Execution 
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim indexFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        ' Tells the Catch block whether a progress dialog was opened and must be closed.
        Dim bProgressShown As Boolean = False
        Try
            ' A local array holds the run's values, so the cached definitions stay for a later
            ' Validate on this instance.
            Dim pparams As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            ' Index 0 holds the input layer.
            Dim param1 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pval = param1.Value

            Dim queryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' Values wrapped as IGPVariable are unpacked to their real value; plain values are
            ' used as they are. The same step repeats for each parameter below.
            If TypeOf pval Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pval = m_GPUtilities.UnpackGPValue(pval)
            End If
            ' Decodes the input into indexFC, the feature class that ScaleShapes reads.
            m_GPUtilities.DecodeFeatureLayer(pval, indexFC, queryFilter)

            Dim param2 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pval = param2.Value
            If TypeOf pval Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pval = m_GPUtilities.UnpackGPValue(pval)
            End If
            ' The output text serves both as the name passed to ScaleShapes and as the prefix of
            ' error and warning messages.
            Dim recFeatClassName As String = pval.GetAsText

            Dim gpUtilities2 As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            ' An existing output is deleted, with a warning, only when OverwriteOutput is on, once
            ' the checks below have passed. Otherwise the run stops here with an error before the
            ' other parameters are read.
            Dim pOutVal As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing
            If m_GPUtilities.Exists(pval) = True Then
                ' OverwriteOutput comes from the environment manager cast to
                ' IGeoProcessorSettings.
                Dim bOverwrite As Boolean = gpUtilities2.OverwriteOutput
                If bOverwrite Then
                    pOutVal = pval
                Else
                    message.AddError(2, recFeatClassName & App.ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            Dim param3 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pval = param3.Value
            If TypeOf pval Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pval = m_GPUtilities.UnpackGPValue(pval)
            End If
            ' CDbl on text that is not numeric throws, and the Catch block turns that into an
            ' error; the conversion follows the current culture.
            Dim xVal As Double = CDbl(pval.GetAsText)

            Dim param4 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(3), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pval = param4.Value
            If TypeOf pval Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pval = m_GPUtilities.UnpackGPValue(pval)
            End If
            Dim yVal As Double = CDbl(pval.GetAsText)

            Dim refPointFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
            Dim parameterSix As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(4), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pval = parameterSix.Value
            If TypeOf pval Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pval = m_GPUtilities.UnpackGPValue(pval)
            End If
            ' An empty point layer leaves refPointFC as Nothing, which selects coordinate mode
            ' below.
            If Not pval.IsEmpty Then
                queryFilter = Nothing
                m_GPUtilities.DecodeFeatureLayer(pval, refPointFC, queryFilter)
            End If

            Dim param5 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(5), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pval = param5.Value
            If TypeOf pval Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pval = m_GPUtilities.UnpackGPValue(pval)
            End If
            Dim refX As Double
            Dim refXProvided As Boolean = False
            ' For example, text "12.5" gives refX = 12.5 and sets refXProvided; empty text fails
            ' IsNumeric, so refX stays 0 and the flag stays False.
            If IsNumeric(pval.GetAsText) Then
                refX = CDbl(pval.GetAsText)
                refXProvided = True
            End If

            Dim param6 As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(pparams.Element(6), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pval = param6.Value
            If TypeOf pval Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pval = m_GPUtilities.UnpackGPValue(pval)
            End If
            Dim refY As Double
            Dim refYProvided As Boolean = False
            If IsNumeric(pval.GetAsText) Then
                refY = CDbl(pval.GetAsText)
                refYProvided = True
            End If

            ' Looking for the Ref Point Feature Class Provided
            Dim strScaleMassage As String = ""
            ' A point layer takes priority; without one, both coordinates must be present. For
            ' example, refX given but refY empty, with no layer, ends the run with an error.
            If refPointFC Is Nothing Then
                If refXProvided = True And refYProvided = True Then
                    strScaleMassage = App.ResourceLoader.GetString(54860)
                Else
                    message.AddError(2, recFeatClassName & App.ResourceLoader.GetString(159354))
                    Exit Sub
                End If
            Else
                strScaleMassage = App.ResourceLoader.GetString(96761)
            End If

            ' Passed through to ScaleShapes unchanged.
            Dim strMassage As String = App.ResourceLoader.GetString(54878)

            ' When this combination of three table entries (the first counted twice) does not
            ' equal 10, a message is shown and the run ends before any output is deleted.
            If (App.LookupTables.Offsets(5) * 2 + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9)) <> 10 Then
                Dim destroy__ As Boolean = App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A key that fails validation also shows the message and ends the run with nothing
            ' deleted.
            If App.KeyTable.ValidateKey(App.KeyTable.GetKey()) = False Then
                Dim destroy_ As Boolean = App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only after every check has passed, so a failed check leaves an
            ' existing output in place; the warning is added before the delete.
            If pOutVal IsNot Nothing Then
                message.AddWarning(recFeatClassName & App.ResourceLoader.GetString(153542))
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim strResult As String = App.ResourceLoader.GetString(155425)
            Dim strTool As String = Me.IGPFunction_DisplayName
            Dim strMess As String = App.ResourceLoader.GetString(155480)


            ' The flag is set right after the dialog opens, so any later exception closes it in
            ' Catch.
            Dim pIndex As Boolean = App.DialogHelper.ShowProgress(strMess, strTool, True)
            bProgressShown = True
            ' refX and refY are passed even in point-layer mode, where they may be 0 because no
            ' number was given.
            Dim resultFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = App.BufferBuilder.ScaleShapes(indexFC, recFeatClassName, strScaleMassage, refX, refY, xVal, yVal, strMassage, refPointFC)
            ' A Nothing result counts as failure: an error names the tool, a status message is
            ' shown, then the dialog is called with False and an empty title, the same call Catch
            ' uses to close it.
            If resultFC Is Nothing Then
                message.AddError(2, App.ResourceLoader.GetString(153836) & strTool & strResult)
                strMess = App.ResourceLoader.GetString(54021)
                App.DialogHelper.ShowProgress(strMess, strTool, True)
                strMess = App.ResourceLoader.GetString(54036)
                pIndex = App.DialogHelper.ShowProgress(strMess, "", False)
                Exit Sub
            Else
                ' On success a completion status is shown before the closing call, and no message
                ' is added.
                strMess = App.ResourceLoader.GetString(54127)
                pIndex = App.DialogHelper.ShowProgress(strMess, strTool, True)
                strMess = App.ResourceLoader.GetString(54036)
                pIndex = App.DialogHelper.ShowProgress(strMess, "", False)
            End If

        Catch
            ' Exceptions from any step, including CDbl conversions and decoding, end as one
            ' severity-2 error; the dialog is closed only if it had been opened.
            message.AddError(2, App.ResourceLoader.GetString(159895) + Err.Description)
            If bProgressShown Then App.DialogHelper.ShowProgress(App.ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
