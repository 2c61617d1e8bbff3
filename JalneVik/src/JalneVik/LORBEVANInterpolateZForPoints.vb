' Defines a geoprocessing tool that takes a point layer and a polygon layer and writes a new
' feature class produced by Interpolator.InterpolateZ. ParameterInfo declares three parameters in
' a fixed order: points, polygons, then the output. Validate and Execute read them by index 0, 1
' and 2, so that order must not change. Validate checks that the two inputs share a spatial
' reference and that the polygon layer is valid, then builds the output schema from the point
' input's fields. Execute decodes the inputs, applies the overwrite and license checks, deletes
' any existing output and runs the interpolation behind a progress dialog.
#Region "Imports statements"

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ETGWCommonApp
Imports App


#End Region

Namespace JalneVik
''' <summary>
''' Implementing IGPFunction lets the geoprocessing framework call ParameterInfo, Validate and
''' Execute. IGPToolBackground adds the background-run flag.
''' </summary>
Public Class LORBEVANInterpolateZForPoints
    Implements IGPFunction
    Implements IGPToolBackground

#Region "Class Constructor"

    Public Sub New()

    End Sub

#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Holds the parameter definitions. Validate fills it lazily from ParameterInfo on first use.
    ''' Execute declares a local of the same name, so it never reads this field.
    ''' </summary>
    Private pParameters As IArray
    ''' <summary>
    ''' One utilities instance serves every unpack, decode, pack, existence and delete call in this
    ''' class.
    ''' </summary>
    Private pUTIL As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Shared scratch value for the parameter currently being handled. Validate and Execute both
    ''' assign it before reading it, so nothing from an earlier call is used.
    ''' </summary>
    Private pInput As IGPValue
#End Region

#Region "IGPFunction Members"
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter discards its value, so the flag always comes from
            ' NativeMethods.IsBackgroundEnabled at the moment it is read.
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(50395)
        End Get
    End Property
    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(133), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1101
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The directory path and the resource text are joined with no separator added, so any
            ' path separator must already be part of one of the two strings.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(192481)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(7146)

        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Only the KeyTable check gates the tool here; Execute runs its own license checks again
        ' before doing any work.
        Return KeyTable.IsLicensed()
    End Function
    ''' <summary>
    ''' A fresh array is built on every read. If any step throws, Nothing is returned, and Validate
    ''' then fails on pParameters.Count and reports that through its Catch block.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                'Input Points
                Dim pFCdomain As IGPFeatureClassDomain
                ' The feature-class domain added below limits this first parameter to point
                ' layers; the second parameter uses the same pattern for polygons.
                Dim pParameter As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pFCdomain = New GPFeatureClassDomainClass
                pFCdomain.AddType(esriGeometryType.esriGeometryPoint)
                pParameter.DataType = New GPFeatureLayerType
                pParameter.Domain = pFCdomain
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = ResourceLoader.GetString(153949)
                pParameter.Name = ResourceLoader.GetString(153976)
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameter)

                'Input Polygons
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pFCdomain = New GPFeatureClassDomainClass
                pFCdomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParameter.DataType = New GPFeatureLayerType
                pParameter.Domain = pFCdomain
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = ResourceLoader.GetString(192542)
                pParameter.Name = ResourceLoader.GetString(192569)
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameter)

                'Output Feature Class
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output has no domain or shape type here; Validate fills in its shape type
                ' and fields from the point input.
                pParameter.DataType = New DEFeatureClassType
                pParameter.Value = New DEFeatureClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = ResourceLoader.GetString(154003)
                pParameter.Enabled = True
                pParameter.Name = ResourceLoader.GetString(154044)
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParameter)

                Return pParameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' InternalValidate first produces one message per parameter, in parameter order. The checks
    ''' below then replace the message at the same index. Every Exit For stops the remaining
    ''' parameters from being checked for this pass.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim pMessages As IGPMessages = New GPMessagesClass

        Dim i As Integer
        Try
            NativeMethods.Initialize()

            'initialise
            Dim pFClayerIn As IFeatureClass = Nothing
            Dim pFClayerPol As IFeatureClass = Nothing
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Cached on the first call only; later validations reuse the same definition array.
            If pParameters Is Nothing Then pParameters = ParameterInfo
            ' The message at position i corresponds to parameter i, which is why the loop fetches
            ' messages with GetMessage(i).
            pMessages = pUTIL.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

            Dim pParamIn As IGPParameter
            Dim pValueIn As IGPParameter
            Dim pMsg As IGPMessage

            'validate values
            For i = 0 To pParameters.Count - 1

                pParamIn = pParameters.Element(i)
                pValueIn = paramvalues.Element(i)
                ' Unpacking resolves model variables to their underlying values before the checks
                ' run.
                pInput = pUTIL.UnpackGPValue(pValueIn)
                pMsg = pMessages.GetMessage(i)

                'check for empty parameter
                If pInput.IsEmpty = False Then

                    'do i = 0
                    If i = 0 Then

                        If pUTIL.Exists(pInput) Then
                            Dim pValueText As String = pInput.GetAsText
                            If pValueText.Contains(ResourceLoader.GetString(53818)) Then pValueText = PathNormalizer.RemoveQuotes(pValueText)
                            pQueryFilter = Nothing
                            ' DecodeFeatureLayer fills pFClayerIn through its ByRef argument. If
                            ' the data does not exist, pFClayerIn stays Nothing.
                            pUTIL.DecodeFeatureLayer(pInput, pFClayerIn, pQueryFilter)
                        End If


                        'do i = 1
                    ElseIf i = 1 Then

                        If pUTIL.Exists(pInput) Then
                            Dim pValueText As String = pInput.GetAsText
                            If pValueText.Contains(ResourceLoader.GetString(53818)) Then pValueText = PathNormalizer.RemoveQuotes(pValueText)
                            pQueryFilter = Nothing
                            pUTIL.DecodeFeatureLayer(pInput, pFClayerPol, pQueryFilter)

                            ' pFClayerIn is local to this call and the loop visits index 0 before
                            ' index 1. So the spatial-reference comparison runs only when the
                            ' point layer was decoded earlier in this same pass.
                            If Not pFClayerIn Is Nothing Then
                                Dim pGeoD1 As IGeoDataset = pFClayerIn
                                Dim pSpatRef1 As ISpatialReference = pGeoD1.SpatialReference
                                Dim pGeoD2 As IGeoDataset = pFClayerPol
                                Dim pSpatRef2 As ISpatialReference = pGeoD2.SpatialReference
                                ' The loop continues after a mismatch. The invalid-layer check
                                ' below can then replace the same message at index 1.
                                If Not NativeMethods.SpatialReferencesEqual(pSpatRef1, pSpatRef2) Then pMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                            End If

                            'validate the featureclass
                            If NativeMethods.IsValidLayer(pFClayerPol) = False Then
                                pMessages.ReplaceError(i, 2, pParamIn.DisplayName & ResourceLoader.GetString(191400))
                                Exit For
                            End If
                        End If


                        'do i = 2
                    ElseIf i = 2 Then

                        Dim pValueText As String = pInput.GetAsText
                        If pValueText.Contains(ResourceLoader.GetString(53818)) Then pValueText = PathNormalizer.RemoveQuotes(pValueText)

                        ' An empty result skips the whole output block, leaving the output value
                        ' as the user entered it.
                        Dim pOutputlayer As String = FieldHelper.GetWorkspaceType(pValueText)

                        'validate output location
                        If pOutputlayer <> String.Empty Then

                            ' Parameter 0 is read again here because building the schema needs its
                            ' data-element description, not the opened feature class.
                            Dim pParamInput As IGPParameter = paramvalues.Element(0)
                            Dim pInputDet As IGPValue = pUTIL.UnpackGPValue(pParamInput)


                            'check if correct det table
                            Dim detTable As IDETable = pUTIL.DecodeDETable(pInputDet)
                            ' If the input cannot be decoded as a data-element table, the loop
                            ' ends without setting an output schema.
                            If detTable Is Nothing Then Exit For
                            Dim detTable2 As IDEFeatureClass = detTable
                            Dim pFields As IFieldsEdit = detTable.Fields
                            ' The field collection is cloned so that adding fields does not change
                            ' the input's own description.
                            Dim pClone As IClone = pFields
                            Dim pFieldsEdit As IFieldsEdit = pClone.Clone

                            Dim pFieldpre As IFields = Nothing
                            'Set up fields
                            If pOutputlayer = ResourceLoader.GetString(62093) Then

                                pFieldpre = FieldHelper.SetupShapeFileFields(pFieldsEdit, Nothing)

                            ElseIf pOutputlayer = ResourceLoader.GetString(66182) Or pOutputlayer = ResourceLoader.GetString(62112) Then

                                Dim b As Boolean = True
                                ' ValidateName reports through the ByRef flag. An error is raised
                                ' only when the call returns True and the flag comes back False.
                                If FieldHelper.ValidateName(pValueText, b) Then
                                    'the name is a reserved word
                                    If b = False Then
                                        pMessages.ReplaceError(i, 2, pParamIn.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If

                                pFieldpre = FieldHelper.SetupGdbFields(pFieldsEdit)

                            Else
                                pMessages.ReplaceError(i, 2, pParamIn.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If
                            ' If the setup helper returns Nothing, the unmodified clone is kept.
                            If pFieldpre IsNot Nothing Then pFieldsEdit = pFieldpre


                            'Checking for the first field
                            '----------------------------------
                            Dim vID As Long = pFieldsEdit.FindField(ResourceLoader.GetString(64580))

                            If vID = -1 Then
                                Dim newField As IFieldEdit = New Field
                                With newField
                                    .Name = ResourceLoader.GetString(64580)
                                    .Type = esriFieldType.esriFieldTypeInteger
                                End With
                                pFieldsEdit.AddField(newField)
                            End If

                            'Checking for the Z field
                            '-----------------------------------------
                            vID = pFieldsEdit.FindField(ResourceLoader.GetString(82652))

                            If vID = -1 Then
                                Dim newField As IFieldEdit = New Field
                                With newField
                                    .Name = ResourceLoader.GetString(91182)
                                    .Type = esriFieldType.esriFieldTypeDouble
                                End With
                                pFieldsEdit.AddField(newField)
                            End If

                            'Pack new output values
                            Dim pClonevalue As IClone = pInput
                            ' The output value is cloned from the user's entry so that its path is
                            ' kept. It then takes the input's shape type, for example point when
                            ' the input is a point layer, together with the edited fields.
                            Dim pValueOut As IGPValue = pClonevalue.Clone
                            Dim pDeoutputDET As IDEFeatureClass = pValueOut
                            pDeoutputDET.ShapeType = detTable2.ShapeType
                            detTable = pDeoutputDET
                            detTable.Fields = pFieldsEdit
                            pValueOut = detTable
                            ' Packing writes the derived schema back into the output parameter, so
                            ' the framework and any later tools see it.
                            pUTIL.PackGPValue(pValueOut, pValueIn)

                        End If

                    End If
                End If
            Next

            Return pMessages

        Catch
            ' Any exception in the checks above, including a Nothing parameter array, ends up here
            ' as a single error.
            pMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pMessages
        End Try

    End Function

    ''' <summary>
    ''' Execute works in a fixed order: decode the inputs, check overwrite, check the license,
    ''' delete any old output, then run with a progress dialog. Each early exit leaves the existing
    ''' data untouched.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, _
     ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim pSpatRef As ISpatialReference = Nothing
        Dim pFClayerIn As IFeatureClass = Nothing
        Dim pFClayerPol As IFeatureClass = Nothing
        Dim pDialogShown As Boolean = False
        Try

            ' From here on a local array holds the run-time values; the cached array keeps the
            ' definitions built by ParameterInfo.
            Dim pParameters As IArray = paramvalues

            Dim pQueryFilter As IQueryFilter = Nothing
            Dim pParam As IGPParameter
            'get input
            pParam = pParameters.Element(0)
            ' The value comes from the parameter, and model variables are unpacked before
            ' decoding.
            pInput = pParam.Value
            If TypeOf pInput Is IGPVariable Then pInput = pUTIL.UnpackGPValue(pInput)
            pQueryFilter = Nothing
            pUTIL.DecodeFeatureLayer(pInput, pFClayerIn, pQueryFilter)

            pParam = pParameters.Element(1)
            pInput = pParam.Value
            If TypeOf pInput Is IGPVariable Then pInput = pUTIL.UnpackGPValue(pInput)
            pQueryFilter = Nothing
            pUTIL.DecodeFeatureLayer(pInput, pFClayerPol, pQueryFilter)

            pParam = pParameters.Element(2)
            pInput = pParam.Value
            If TypeOf pInput Is IGPVariable Then pInput = pUTIL.UnpackGPValue(pInput)
            ' The text form of the output value is the name handed to InterpolateZ.
            Dim outputname As String = pInput.GetAsText
            Dim pGPEnvMgr As IGeoProcessorSettings = envMgr

            'Overwrite Output (condition)
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only recorded here. It is deleted later, after the license
            ' checks pass, so a failed check does not lose it.
            If pUTIL.Exists(pInput) Then
                If pGPEnvMgr.OverwriteOutput Then
                    pOutVal = pInput
                Else
                    ' Without the overwrite setting, an existing output stops the run with an
                    ' error.
                    message.AddError(2, outputname & ResourceLoader.GetString(153605))
                    Exit Sub
                End If

            End If

            'Check license
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                ' This path reports only through SendInfo and exits, so no error is added to the
                ' geoprocessing messages.
                Dim msgSent As Boolean = NativeMethods.SendInfo(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If Not KeyTable.CheckAvailability(KeyTable.GetLicenseType()) Then
                Dim msg As Boolean = NativeMethods.SendInfo(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                ' A warning records the overwrite before the old output is deleted.
                message.AddWarning(outputname & ResourceLoader.GetString(153542))
                pUTIL.Delete(pOutVal)
            End If

            'initiate
            Dim sFile As String = ResourceLoader.GetString(155425)
            Dim sTitle As String = Me.DisplayName
            Dim pTrackCan As Boolean = DialogHelper.UpdateProgress(ResourceLoader.GetString(155480), sTitle, True)
            ' This flag is set only after the dialog has been opened, so the Catch block closes
            ' the dialog only when it is actually showing.
            pDialogShown = True


            Dim outFeatCL As IFeatureClass = Interpolator.InterpolateZ(pFClayerIn, pFClayerPol, outputname)
            ' A Nothing result is treated as failure. The error is added, then the dialog shows
            ' its finishing text and is closed before exiting.
            If outFeatCL Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & sTitle & sFile)
                Dim pFinished As Boolean = DialogHelper.UpdateProgress(ResourceLoader.GetString(54021), sTitle, True)
                Dim pClosed As Boolean = DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' On success the completion text is shown and then the dialog is closed, using the
            ' same two-step pattern as the failure path.
            DialogHelper.UpdateProgress(ResourceLoader.GetString(54127), sTitle, True)
            DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)

        Catch
            ' Err.Description is appended to the error text so the message log shows what failed
            ' during the run.
            message.AddError(2, ResourceLoader.GetString(179383) & Err.Description)
            If pDialogShown Then DialogHelper.UpdateProgress(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub
#End Region

End Class
End Namespace
