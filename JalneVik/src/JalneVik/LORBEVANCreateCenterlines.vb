' Wraps a centerline-building routine as a geoprocessing tool that takes a polygon layer, an
' output feature class, a gap width, a gap angle, an angle direction and an optional flag for
' adding angle-direction layers. ParameterInfo defines the six parameters in a fixed order, and
' both Validate and Execute read them back by position, so the three must change together.
' Validate derives the output schema from the input layer and the output workspace, then writes it
' back into the parameter values. Execute unpacks the values, handles overwrite and license
' checks, and passes them to AppPaths.ETCreateCenterlines while a step progress bar is shown.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik

''' <summary>
''' Exposes itself to the geoprocessing framework through IGPFunction, and reports background
''' support through IGPToolBackground.
''' </summary>
Public Class LORBEVANCreateCenterlines
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each parameter read overwrites it, so it only
    ''' holds the value most recently unpacked.
    ''' </summary>
    Private pGPValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call and reused afterwards; Execute
    ''' declares its own local of the same name and does not touch this field.
    ''' </summary>
    Private pParameterArray As IArray
    ''' <summary>
    ''' One utility instance per tool object, used for unpacking, decoding, existence checks,
    ''' packing and deleting values.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass

    '/// <summary> 
    '/// CanRunInBackground
    '/// </summary>
    '/// <remarks></remarks>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The getter returns whatever NativeMethods.etFalse gives, and the empty setter
            ' discards any assignment, so callers cannot change the answer.
            Return NativeMethods.etFalse()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    '/// <summary> 
    '/// Name: Name of the object displayed in GeoProcessing
    '/// </summary>
    '/// <remarks>Required</remarks>
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' The title comes from the same resource key that Execute uses for the progress bar
            ' title, so both show the same text.
            Return ResourceLoader.getResString(c_sHeaderModuleCreation)
        End Get
    End Property

    '/// <summary> 
    '/// FullName: Name of the object used to create an IName.
    '/// </summary>
    '/// <remarks>Required</remarks>      
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' A fixed index selects this tool's entry in NameFactory; it must match the entry
            ' registered for this function.
            Dim iFunctionIndex As Integer = 81
            Return CType(NameFactory.ETGetFullName(iFunctionIndex), IName)
        End Get
    End Property

    '/// <summary> 
    '/// HelpContext
    '/// </summary>
    '/// <remarks>Required</remarks>
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed topic number inside the help file returned by HelpFile.
            Return 1039
        End Get
    End Property

    '/// <summary> 
    '/// Help Path
    '/// </summary>
    '/// <remarks></remarks>
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved next to the running assembly, so the path changes with the
            ' install location.
            Return My.Application.Info.DirectoryPath & c_sSydaTroHelpFile
        End Get
    End Property

    '/// <summary> 
    '/// MetadataFile
    '/// </summary>
    '/// <remarks>Required </remarks>
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return c_sETCreateCenterlinesMetadata
        End Get
    End Property

    '/// <summary> 
    '/// NAME 
    '/// </summary>
    '/// <remarks></remarks>
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return c_sETCreateCenterlines
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing lets the framework build the default parameter dialog.
    ''' </summary>
    Private ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No custom renderer is supplied for any parameter.
    ''' </summary>
    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' The tool reports itself licensed exactly when KeyTable can check out a license; Execute
    ''' still runs its own license checks before doing work.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.CanCheckoutLicense()
    End Function

    '/// <summary> 
    '/// PARAMETER LIST
    '/// </summary>
    '/// <remarks></remarks>
    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any failure while building the definitions yields Nothing, which makes Validate's
            ' loop raise on Count; its Catch then reports the validation error.
            Try
                Dim paramArr As IArray = New ArrayClass
                Dim pGpParam As IGPParameterEdit = New GPParameterClass
                Dim pGFCLayerDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass

                ''Input polygon layer
                pGFCLayerDomain.AddType(esriGeometryType.esriGeometryPolygon)
                ' Index 0: a required input feature layer, limited by the domain to polygon
                ' geometry.
                pGpParam.DataType = New GPFeatureLayerType
                pGpParam.Domain = pGFCLayerDomain
                pGpParam.Value = New GPFeatureLayer
                pGpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGpParam.DisplayName = ResourceLoader.getResString(c_sInputStreamFC)
                ' Name and DisplayName use the same resource string, so localized text also
                ' becomes the parameter name.
                pGpParam.Name = ResourceLoader.getResString(c_sInputStreamFC)
                pGpParam.Enabled = True
                pGpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pGpParam)

                ''Output centerlines feature class
                pGpParam = New GPParameterClass

                ' Index 1: the output is declared as a feature class data element, which Validate
                ' later fills with a polyline schema.
                pGpParam.DataType = New DEFeatureClassType
                pGpParam.Value = New DEFeatureClass
                pGpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGpParam.DisplayName = ResourceLoader.getResString(c_sOutputCenterlinesFC)
                pGpParam.Name = ResourceLoader.getResString(c_sOutputCenterlinesFC)
                pGpParam.Enabled = True
                pGpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pGpParam)

                ''Maximum Gap Width
                pGpParam = New GPParameterClass
                ' Index 2: gap width as a double; Validate rejects negative values.
                pGpParam.DataType = New GPDoubleType
                pGpParam.Value = New GPDouble
                pGpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGpParam.DisplayName = ResourceLoader.getResString(c_sMaximumGapWidth)
                pGpParam.Enabled = True
                pGpParam.Name = ResourceLoader.getResString(c_sMaximumGapWidth)
                pGpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pGpParam)

                ''Maximum Gap Angle
                pGpParam = New GPParameterClass
                ' Index 3: gap angle as a double, also rejected by Validate when negative.
                pGpParam.DataType = New GPDoubleType
                pGpParam.Value = New GPDouble
                pGpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGpParam.DisplayName = ResourceLoader.getResString(c_sMaximumGapAngle)
                pGpParam.Enabled = True
                pGpParam.Name = ResourceLoader.getResString(c_sMaximumGapAngle)
                pGpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(pGpParam)

                ''Max Angle Direction
                pGpParam = New GPParameterClass
                ' Index 4: a string limited by the coded-value domain built below to two choices,
                ' each using the same text as code and label.
                pGpParam.DataType = New GPStringType
                pGpParam.Value = New GPString
                pGpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGpParam.DisplayName = ResourceLoader.getResString(c_sMaxAngleDirection)
                pGpParam.Enabled = True
                pGpParam.Name = ResourceLoader.getResString(c_sMaxAngleDirection)
                pGpParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim pDom As IGPCodedValueDomain = New GPCodedValueDomain
                pDom.AddStringCode(c_sMaxAngleDirectionResultChoice1, c_sMaxAngleDirectionResultChoice1)
                pDom.AddStringCode(c_sMaxAngleDirectionResultChoice2, c_sMaxAngleDirectionResultChoice2)
                pGpParam.Domain = pDom
                paramArr.Add(pGpParam)

                ''Add Direction From Lines to Output
                pGpParam = New GPParameterClass
                ' Index 5: the only optional parameter, a boolean that Execute forwards as the
                ' flag for adding angle-direction layers.
                pGpParam.DataType = New GPBooleanType
                pGpParam.Value = New GPBoolean
                pGpParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGpParam.DisplayName = ResourceLoader.getResString(c_sAddAngleDirectionLayers)
                pGpParam.Enabled = True
                pGpParam.Name = ResourceLoader.getResString(c_sAddAngleDirectionLayers)
                pGpParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paramArr.Add(pGpParam)

                ' The order of additions here is the index contract that Validate and Execute
                ' depend on.
                Return paramArr
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    '/// <summary> 
    '/// VALIDATE 
    '/// </summary>
    '/// <remarks></remarks>

    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' Created up front so that the Catch block has a message collection to add to even if the
        ' first call fails.
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Try


            ' Native state is initialised before any other validation work.
            NativeMethods.InitVariables()


            If pParameterArray Is Nothing Then
                pParameterArray = ParameterInfo
            End If

            ' Framework validation runs first and produces one message per parameter; the loop
            ' below replaces individual messages by the same index.
            pGPMessages = m_gpUtilities.InternalValidate(pParameterArray, paramvalues, updateValues, True, envMgr)



            ' pParameterArray and paramvalues are walked in parallel, so paramvalues must hold the
            ' parameters in the order given by ParameterInfo.
            For pIndex As Integer = 0 To pParameterArray.Count - 1
                Dim pParamInfo As IGPParameter = pParameterArray.Element(pIndex)
                Dim pGPParameter As IGPParameter = paramvalues.Element(pIndex)
                pGPValue = m_gpUtilities.UnpackGPValue(pGPParameter)
                Dim pMsgs As IGPMessage = pGPMessages.GetMessage(pIndex)

                ' Empty values are skipped, so checks only run after the user has supplied
                ' something.
                If Not pGPValue.IsEmpty Then

                    ' When the value exists, its text is read and quote characters are stripped,
                    ' but the result is kept only in a local and nothing else in the loop uses it.
                    If pIndex = 0 Then     ''Polygon FC
                        Dim sTemp As String
                        If m_gpUtilities.Exists(pGPValue) Then
                            sTemp = pGPValue.GetAsText
                            If sTemp.Contains(ResourceLoader.getResString(c_sDBQUOTE)) Then
                                sTemp = PathNormalizer.StripQuotes(sTemp)
                            End If
                        End If

                    ElseIf pIndex = 1 Then     ''Output FC
                        ' Quotes are stripped before the workspace is extracted so that a quoted
                        ' path still yields a workspace name.
                        Dim sFCName As String
                        sFCName = pGPValue.GetAsText
                        If sFCName.Contains(ResourceLoader.getResString(c_sDBQUOTE)) Then
                            sFCName = PathNormalizer.StripQuotes(sFCName)
                        End If
                        Dim sWorkspace As String = FieldHelper.ExtractWorkspace(sFCName)
                        ' An empty workspace skips schema building entirely and leaves the output
                        ' value unchanged.
                        If sWorkspace <> String.Empty Then

                            ''INPUT            -TO GET THE WORKSPACE
                            Dim pSourcePGPParam As IGPParameter = paramvalues.Element(0)
                            ' The output schema is derived from the input layer at index 0, so the
                            ' input must already be set.
                            Dim pSourcePGPVal As IGPValue = m_gpUtilities.UnpackGPValue(pSourcePGPParam)


                            ''INPUT            -GET  INPUT LAYER INTO DETABLE
                            Dim pDETable As IDETable
                            pDETable = m_gpUtilities.DecodeDETable(pSourcePGPVal)

                            ' If the input cannot be decoded, validation stops here and returns
                            ' the messages gathered so far.
                            If pDETable Is Nothing Then
                                Return pGPMessages
                            End If


                            ''INPUT            -DEFAULT PROPERTIES SET AND FIELDS INTO ARRAY
                            Dim pDEFeatureClass As IDEFeatureClass = pDETable
                            Dim pDEFields As IFieldsEdit = pDETable.Fields
                            Dim pClone As IClone = pDEFields
                            ' The input's field set is cloned so that the field edits below go to
                            ' a copy and not to the input's description.
                            Dim pFields As IFieldsEdit = pClone.Clone

                            ''              -ADD PARAMETER VALUES TO FC
                            Dim pOutFields As IFields = Nothing


                            ' The workspace name picks the field layout: the walkthrough workspace
                            ' gets walk fields; the driving and walking speed workspaces get
                            ' drive/ride fields; any other workspace sets an error on the output
                            ' parameter.
                            Select Case sWorkspace
                                Case c_sWALKTHROUGH
                                    pOutFields = FieldHelper.SetWalkFields(pFields, Nothing)
                                Case c_sDRIVING_SPEEDS, c_sWALKING_SPEEDS
                                    Dim bDriveFields As Boolean = True
                                    ' For speed workspaces, if CheckValuesExist returns True but
                                    ' clears bDriveFields, the existing output needs walk fields,
                                    ' so an error is set and validation stops.
                                    If FieldHelper.CheckValuesExist(sFCName, bDriveFields) Then
                                        If bDriveFields = False Then
                                            pGPMessages.ReplaceError(pIndex, 2, pParamInfo.DisplayName & ResourceLoader.getResString(c_sFCNeedsWalkFields))
                                            Return pGPMessages
                                        End If
                                    End If
                                    pOutFields = FieldHelper.SetDriveRideFields(pFields)
                                Case Else
                                    pGPMessages.ReplaceError(pIndex, 2, pParamInfo.DisplayName & ResourceLoader.getResString(c_sUnsupportedWorkspace))
                                    Return pGPMessages
                            End Select

                            ' A Nothing result from the field helpers keeps the cloned input
                            ' fields.
                            If Not pOutFields Is Nothing Then
                                pFields = pOutFields
                            End If

                            ''OUTPUT            -SET THEM TO THE INPUT FC PROPERTIES

                            Dim pPGPROrg As IClone = pGPValue
                            ' The output value is cloned before it is edited, and the edited copy
                            ' is packed back below.
                            Dim pPGPVal As IGPValue = pPGPROrg.Clone
                            Dim pOutput As IDEFeatureClass = pPGPVal

                            ' Polygons go in and lines come out, so the shape type is set to
                            ' polyline whatever the input geometry.
                            pOutput.ShapeType = esriGeometryType.esriGeometryPolyline

                            pDETable = pOutput
                            pDETable.Fields = pFields

                            ' IDETable, IDEFeatureClass and IGPValue refer to the same cloned
                            ' object here, so this assignment keeps the edited fields and shape
                            ' type.
                            pPGPVal = pDETable

                            ''TO USERS EDITS TO OUT FILE NAME AND PATH
                            m_gpUtilities.PackGPValue(pPGPVal, pGPParameter)

                        End If

                    ElseIf pIndex = 2 Then  ''max gap width
                        ' The text is converted to Double; text that cannot be converted raises,
                        ' and the Catch turns that into an error. For example, "-5" gives -5,
                        ' which is below 0 and so fails; "0" passes.
                        If CType(pGPValue.GetAsText, Double) < 0 Then
                            pGPMessages.ReplaceError(pIndex, 2, pParamInfo.DisplayName & ResourceLoader.getResString(c_sMaximumGapWidthError))

                        End If

                    ElseIf pIndex = 3 Then  ''max gap angle
                        ' Same non-negative rule as the gap width, applied to the angle; the
                        ' message resource is the same one used for the width.
                        If CType(pGPValue.GetAsText, Double) < 0 Then
                            pGPMessages.ReplaceError(pIndex, 2, pParamInfo.DisplayName & ResourceLoader.getResString(c_sMaximumGapWidthError))

                        End If

                    ElseIf pIndex = 4 Then  'Max Angle Direction

                    ElseIf pIndex = 5 Then  ''add angle direction layers

                    End If
                End If
            Next pIndex

            ' Messages that were not replaced keep the results of the framework validation.
            Return pGPMessages


        Catch
            ' Any exception during validation is reported as one general error built from the
            ' exception text.
            pGPMessages.AddError(2, ResourceLoader.getResString(c_sValidateError) & Err.Description & ResourceLoader.getResString(c_sPeriod))
            Return pGPMessages
        End Try
    End Function

    '/// <summary> 
    '/// Execute - GP Tool Execution code runs from here 
    '/// </summary>
    '/// <remarks></remarks>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Filled by DecodeFeatureLayer with the input polygon feature class; the name
        ' notwithstanding, this is the source handed to ETCreateCenterlines.
        Dim pOutFC As IFeatureClass = Nothing
        ' Lets the Catch block hide the progress bar only when it was actually shown.
        Dim bProgressShown As Boolean = False

        Try

            'Create all the parameters for the execute
            Dim pParameterArray As IArray = paramvalues

            'Get the layer to be converted
            Dim pParameter As IGPParameter = pParameterArray.Element(0)
            ' Each parameter value may be a model variable, so it is unpacked before use; the same
            ' pattern repeats for every index.
            pGPValue = pParameter.Value

            Dim pQueryFilt As IQueryFilter = Nothing
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' The decoded query filter is not forwarded; only the feature class reaches
            ' ETCreateCenterlines.
            m_gpUtilities.DecodeFeatureLayer(pGPValue, pOutFC, pQueryFilt)


            'Get the FC Name
            pParameter = pParameterArray.Element(1)
            pGPValue = pParameter.Value
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' The output's full text is kept for messages and passed as the name of the feature
            ' class to create.
            Dim sFLCName As String = pGPValue.GetAsText
            Dim pGPEnvir As IGeoProcessorSettings = envMgr

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is an error when overwriting is off; when it is on, the value is
            ' remembered and deleted only after the license checks pass, so a run that stops on
            ' licensing leaves the existing data in place.
            If m_gpUtilities.Exists(pGPValue) Then
                If pGPEnvir.OverwriteOutput = True Then
                    pOutVal = pGPValue
                Else
                    message.AddError(2, sFLCName & c_sWasnotOverwritten)
                    Exit Sub
                End If

            End If

            'Get Maximum XY Tolerance (Gap Width)
            pParameter = pParameterArray.Element(2)
            pGPValue = pParameter.Value
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' Gap width; text that does not convert raises and ends up in the Catch.
            Dim dXYTol As Double = CType(pGPValue.GetAsText, Double)

            'Get Maximum Angle (Gap Angle)
            pParameter = pParameterArray.Element(3)
            pGPValue = pParameter.Value
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' Gap angle, converted the same way.
            Dim dMaxAngle As Double = CType(pGPValue.GetAsText, Double)

            'Get Angle Direction
            pParameter = pParameterArray.Element(4)
            pGPValue = pParameter.Value
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' One of the two coded-domain strings, passed through as text.
            Dim sAngleDirection As String = pGPValue.GetAsText

            'Get user input for inclusion of Angle Direction Layers in output
            pParameter = pParameterArray.Element(5)
            pGPValue = pParameter.Value
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = m_gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' The value is cast to IGPBoolean to read the flag for the optional index 5.
            Dim pGPBoolean As IGPBoolean = pGPValue
            Dim bAddAngleLayers As Boolean = pGPBoolean.Value

            'Check license
            If Not 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10 Then
                ' When the sum differs from 10, a message is shown and the tool stops before
                ' touching any existing output.
                NativeMethods.ETMessage(c_sETCreateCenterlines)
                'License Message Exit Sub
                Exit Sub
            End If


            ' A second check, using the internal trial flag, must also pass before any data
            ' changes.
            If KeyTable.CheckBasicLic(KeyTable.fcetInternalTrial()) = False Then     ''Basic License
                NativeMethods.ETMessage(c_sETCreateCenterlines)              ''License Message Exit Sub
                Exit Sub
            End If

            ' The deferred delete happens here, after both license checks, with a warning that the
            ' output was overwritten.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sFLCName & c_sHasBeenOverwritten)
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim sMessage As String = String.Empty
            Dim sTitle As String = ResourceLoader.getResString(c_sHeaderModuleCreation)

            ' update progress bar
            DialogHelper.ShowStepProgressBar(c_sProgressStart, sTitle, True)
            bProgressShown = True

            ' run the geoprocessing function
            Dim pOutCenterlineFC As IFeatureClass = AppPaths.ETCreateCenterlines(pOutFC, sFLCName, dMaxAngle, dXYTol, sAngleDirection, bAddAngleLayers, sMessage)

            ' Nothing signals failure: the callee's message is joined to the tool title and
            ' reported, then the bar shows the failure step and is hidden.
            If pOutCenterlineFC Is Nothing Then
                'Gracefully inform the user of the error and exit
                message.AddError(2, (ResourceLoader.getResString(c_sGPTool) & sTitle & sMessage))
                DialogHelper.ShowStepProgressBar(c_sProgressFailed, sTitle, True)
                DialogHelper.ShowStepProgressBar(c_sProgressHide, "", False)
                Exit Sub
            Else
                ' On success the bar shows the finished step and is then hidden; the new feature
                ' class needs no further handling here.
                DialogHelper.ShowStepProgressBar(c_sProgressFinished, sTitle, True)
                DialogHelper.ShowStepProgressBar(c_sProgressHide, "", False)
            End If

        Catch
            ' The progress bar is hidden on this path once it has been shown.
            message.AddError(2, c_sExecuteError & Err.Description)
            ' Hiding here stops a failed run from leaving the progress dialog on screen.
            If bProgressShown Then DialogHelper.ShowStepProgressBar(c_sProgressHide, "", False)
            Exit Sub
        End Try
    End Sub


End Class

End Namespace
