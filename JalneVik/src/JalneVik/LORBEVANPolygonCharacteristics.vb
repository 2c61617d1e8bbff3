' Defines a geoprocessing tool that takes a polygon feature layer and passes its feature class,
' two flags and a decimal count to PolygonGeneralizer.GeneratePolyCharacteristics. ParameterInfo
' declares five positional parameters, and Validate and Execute both address them by index, so
' their order is a shared contract. Validate reuses the cached definition array and copies the
' input's schema, with nine numeric fields added, into the derived output parameter. Execute reads
' the values, runs two license checks, brackets the work with DialogHelper.HideToolWindows calls
' and reports failure through the geoprocessor's message list.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ETGWCommonApp
Imports App

Namespace JalneVik
''' <summary>
''' The tool keeps only two pieces of state between calls: the cached definition array and the last
''' unpacked value.
''' </summary>
Public Class LORBEVANPolygonCharacteristics
    Implements IGPFunction
    Implements IGPToolBackground

#Region "Class Data"
    ''' <summary>
    ''' Holds the most recently unpacked parameter value. Validate and Execute overwrite it on every
    ''' parameter read, so it carries no meaning from one call to the next.
    ''' </summary>
    Dim pInValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call; it stays Nothing until then.
    ''' </summary>
    Dim paramvalue As IArray
    ''' <summary>
    ''' A single GPUtilities instance does the unpacking, decoding, validating and packing in both
    ''' Validate and Execute.
    ''' </summary>
    Dim gpUtilities3 As GPUtilities = New GPUtilities
#End Region

#Region "IGPToolBackground Implementations"
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The setter discards assignments, so the answer always comes from
            ' NativeMethods.BackgroundAllowed at the moment of the read.
            Return NativeMethods.BackgroundAllowed()
        End Get
        Set(value As Boolean)
        End Set
    End Property
#End Region

#Region "IGPFunction Implementations"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(33718)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.ToolboxLoc(89)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1103
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory and the resource string are joined with no separator added
            ' here, so any separator has to come from one of the two parts.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(184497)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(5178)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
          ' Returning Nothing leaves the geoprocessor to build its default parameter dialog.
          Return Nothing
        End Get
    End Property
    Private Function GetRenderer(pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
      ' No custom renderer is supplied for any parameter.
      Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The licensing decision is delegated entirely to KeyTable.
        Return KeyTable.CheckLicenses()
    End Function
#End Region

#Region "Parameter Definition (ParameterInfo)"
    ''' <summary>
    ''' Builds a fresh array of five definitions on each read. Validate and Execute rely on the
    ''' positions by index: 0 is the feature layer, 1 and 2 are booleans, 3 is the decimal count and
    ''' 4 is the derived output. Inserting or reordering entries therefore shifts every case there.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim array As IArray = New ESRI.ArcGIS.esriSystem.Array

                ' Feature Layer
                Dim pGPParam As IGPParameterEdit = New GPParameter
                Dim pFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Restricts the input to polygon feature classes, so layers of other geometry
                ' types fail validation.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)

                pGPParam.DataType = New GPFeatureLayerType
                pGPParam.Domain = pFeatureClassDomain
                pGPParam.Value = New GPFeatureLayer
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = ResourceLoader.GetString(153949)
                pGPParam.Name = ResourceLoader.GetString(153976) '1
                pGPParam.Enabled = True
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(pGPParam)

                ' Dimensions
                pGPParam = New GPParameter
                pGPParam.DataType = New GPBooleanType
                pGPParam.Value = New GPBoolean
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = ResourceLoader.GetString(184560)
                pGPParam.Enabled = True
                pGPParam.Name = ResourceLoader.GetString(184607) '2
                ' The parameter is optional, so an unset flag reaches Execute as the default
                ' GPBoolean value.
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(pGPParam)

                ' CentroidTofFeatures
                pGPParam = New GPParameter
                pGPParam.DataType = New GPBooleanType
                pGPParam.Value = New GPBoolean
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = ResourceLoader.GetString(184634)
                pGPParam.Enabled = True
                pGPParam.Name = ResourceLoader.GetString(184689) '3
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(pGPParam)

                ' NbPoints
                pGPParam = New GPParameter
                ' This is a Long parameter, and Execute converts its text to Integer.
                pGPParam.DataType = New GPLongType
                pGPParam.Value = New GPLong
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = ResourceLoader.GetString(167946)
                pGPParam.Enabled = True
                pGPParam.Name = ResourceLoader.GetString(168045) '4
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim pGPNumericDomain As IGPNumericDomain = New GPNumericDomain
                ' An empty value is allowed, and Execute then falls back to 2 decimals.
                pGPNumericDomain.AllowEmpty = True
                pGPNumericDomain.LowLimit = 0
                pGPNumericDomain.LowLimitInclusive = True
                ' Both bounds are inclusive, so 0 and 8 pass and 9 is rejected during validation
                ' before Execute sees it.
                pGPNumericDomain.SetHighLimit(True, 8)
                pGPParam.Domain = pGPNumericDomain
                array.Add(pGPParam)

                ' Output
                pGPParam = New GPParameter
                pGPParam.DataType = New DEFeatureClassType
                pGPParam.Value = New DEFeatureClass
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParam.DisplayName = ResourceLoader.GetString(154003)
                pGPParam.Name = ResourceLoader.GetString(154044) '5
                pGPParam.Enabled = True
                ' The user does not set this derived parameter; Validate fills it with the input's
                ' schema plus the added fields.
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                array.Add(pGPParam)

                Return array
            Catch ex As Exception
                ' Any failure yields Nothing rather than a partial array. Validate's loop then
                ' throws on Count, and its Catch turns that into an error message.
                Return Nothing
            End Try
        End Get
    End Property
#End Region

#Region "Validate"
    ''' <summary>
    ''' Validate runs the standard checks for all parameters first. Only the input layer then gets
    ''' custom handling, which shapes the output schema.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iParams As Integer

        Dim pInFeatureclass1 As IFeatureClass = Nothing
        Dim gpMsg As IGPMessage
        Dim ipMsgs As IGPMessages
        Dim pInFeatureclass As IFeatureClass = Nothing
        ipMsgs = New GPMessages
        Dim pParamInfo As IGPParameter
        Dim gpParam As IGPParameter
        Dim sFullName As String
        Try
            NativeMethods.SetLicensingEnvironment()
            ' The definition array is built on the first validation only and then reused. Execute
            ' reads the run's values from a local array, so a later Validate still reuses the definitions.
            If paramvalue Is Nothing Then paramvalue = ParameterInfo
            ' Returns one message per parameter, checked against the definitions' types, domains
            ' and required flags. The loop below fetches these messages by the same position.
            ipMsgs = gpUtilities3.InternalValidate(paramvalue, paramvalues, updateValues, True, envMgr)

            ' Definitions and values are walked in step, so both arrays must have the same length.
            ' Empty values are skipped, which leaves the output schema untouched until a layer is
            ' chosen.
            For iParams = 0 To paramvalue.Count - 1 Step 1
                pParamInfo = paramvalue.Element(iParams)
                gpParam = paramvalues.Element(iParams)

                pInValue = gpUtilities3.UnpackGPValue(gpParam)
                gpMsg = ipMsgs.GetMessage(iParams)

                If Not pInValue.IsEmpty() Then
                    Select Case iParams
                        Case 0
                            ' Input Feature Layer 
                            If (gpUtilities3.Exists(pInValue)) Then
                                sFullName = pInValue.GetAsText()
                                If sFullName.Contains(ResourceLoader.GetString(53818)) Then
                                    sFullName = PathNormalizer.GetOriginalName(sFullName)
                                End If
                                gpUtilities3.DecodeFeatureLayer(pInValue, pInFeatureclass1, Nothing)
                            End If

                            ' Works on a clone, so adding fields changes only the copy that goes
                            ' to the output parameter, not the input layer's own value.
                            Dim pclone As IClone = pInValue
                            Dim pinValuec As IGPValue = pclone.Clone
                            ' Add field to table
                            Dim outTable As IDETable = gpUtilities3.DecodeDETable(pinValuec)
                            Dim pOutFields As IFieldsEdit = Nothing

                            ' Add field to table
                            If Not outTable Is Nothing Then
                                pOutFields = outTable.Fields()
                                Dim fieldIndex As Long
                                Dim pOutField As IFieldEdit
                                ' Each field is added only when absent, so repeated validation
                                ' passes, or an input that already has the field, produce no
                                ' duplicates. Of the nine fields, five are Double and four are
                                ' Integer.
                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(82458))

                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(82458)
                                    pOutField.Type = esriFieldType.esriFieldTypeDouble
                                    pOutFields.AddField(pOutField)
                                End If
                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(87578))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(87578)
                                    pOutField.Type = esriFieldType.esriFieldTypeDouble
                                    pOutFields.AddField(pOutField)
                                End If
                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(111246))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(111246)
                                    pOutField.Type = esriFieldType.esriFieldTypeDouble
                                    pOutFields.AddField(pOutField)
                                End If

                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(111263))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(111263)
                                    pOutField.Type = esriFieldType.esriFieldTypeDouble
                                    pOutFields.AddField(pOutField)
                                End If

                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(111278))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(111278)
                                    pOutField.Type = esriFieldType.esriFieldTypeInteger
                                    pOutFields.AddField(pOutField)
                                End If

                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(111295))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(111295)
                                    pOutField.Type = esriFieldType.esriFieldTypeInteger
                                    pOutFields.AddField(pOutField)
                                End If

                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(111312))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(111312)
                                    pOutField.Type = esriFieldType.esriFieldTypeInteger
                                    pOutFields.AddField(pOutField)
                                End If

                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(111333))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(111333)
                                    pOutField.Type = esriFieldType.esriFieldTypeInteger
                                    pOutFields.AddField(pOutField)
                                End If

                                fieldIndex = pOutFields.FindField(ResourceLoader.GetString(111365))
                                If fieldIndex = -1 Then
                                    pOutField = New Field
                                    pOutField.Name = ResourceLoader.GetString(111365)
                                    pOutField.Type = esriFieldType.esriFieldTypeDouble
                                    pOutFields.AddField(pOutField)
                                End If
                                ' Writes the edited field collection back to the cloned
                                ' description.
                                outTable.Fields = pOutFields

                                ' Position 4 is the derived output. Packing the clone there
                                ' exposes the added fields to downstream tools before the tool
                                ' runs.
                                Dim outpararm As IGPParameter = paramvalues.Element(4)
                                gpUtilities3.PackGPValue(pinValuec, outpararm)

                            End If

                        ' The remaining parameters need no checks beyond those done by
                        ' InternalValidate.
                        Case 1
                            ' Dimension boolean 
                        Case 2
                            ' centroid boolean 
                        Case 3
                            'decimals
                        Case 4
                            ' Out Table 

                    End Select
                End If
            Next

            Return ipMsgs
        Catch ex As Exception
            ' Err.Description carries the caught exception's text. It is wrapped between two
            ' resource strings and returned together with any messages gathered so far.
            ipMsgs.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
            Return ipMsgs
        End Try
    End Function
#End Region

#Region "Execute"
    ''' <summary>
    ''' Execute reads all four inputs, checks licensing and runs GeneratePolyCharacteristics on the
    ''' input feature class itself. It never reads parameter 4.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inParam As IGPParameter

        Dim pInFeatureclass As IFeatureClass = Nothing
        Dim pInQFilter As IQueryFilter = Nothing

        Dim IgPBool As IGPBoolean
        Dim BooAddDimensions As Boolean
        Dim BooCentroidTotherFeature As Boolean
        Dim Decimals As Integer

        Dim bProgressOpen As Boolean = False
        Try
            '///////// Get parameter values
            Dim paramvalue As IArray = paramvalues
            inParam = paramvalue.Element(0)
            pInValue = inParam.Value
            ' A value bound to a model variable is unwrapped before use, and the same step repeats
            ' for each parameter.
            If TypeOf pInValue Is IGPVariable Then pInValue = gpUtilities3.UnpackGPValue(pInValue)

            gpUtilities3.DecodeFeatureLayer(pInValue, pInFeatureclass, pInQFilter)

            inParam = paramvalue.Element(1)
            pInValue = inParam.Value
            If TypeOf pInValue Is IGPVariable Then pInValue = gpUtilities3.UnpackGPValue(pInValue)
            ' The assignment casts the value to IGPBoolean, so a value of any other kind throws
            ' and ends in the Catch.
            IgPBool = pInValue
            BooAddDimensions = IgPBool.Value

            inParam = paramvalue.Element(2)
            pInValue = inParam.Value
            If TypeOf pInValue Is IGPVariable Then pInValue = gpUtilities3.UnpackGPValue(pInValue)
            IgPBool = pInValue
            BooCentroidTotherFeature = IgPBool.Value

            inParam = paramvalue.Element(3)
            pInValue = inParam.Value
            If TypeOf pInValue Is IGPVariable Then pInValue = gpUtilities3.UnpackGPValue(pInValue)

            ' Non-empty text is converted implicitly to Integer, so "5" gives 5. The domain has
            ' already kept it within 0 to 8.
            If Len(pInValue.GetAsText) = 0 Then
                Decimals = 2
            Else
                Decimals = pInValue.GetAsText
            End If

            ' Both license checks run after the parameters are read but before any HideToolWindows
            ' call. Leaving here therefore needs no closing call and adds nothing to message; the
            ' user sees only the not-licensed notice.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bqt As Boolean = NativeMethods.ShowNotLicensed(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If Not KeyTable.ValidateLicense(KeyTable.CheckIf()) Then
                Dim bqy As Boolean = NativeMethods.ShowNotLicensed(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' pMsg becomes the tail of the failure error below.
            Dim pMsg As String = ResourceLoader.GetString(155425)
            Dim pname As String = DisplayName
            ' This is the opening HideToolWindows call. bProgressOpen is set right after it so the
            ' Catch knows whether the closing call is owed.
            Dim boP As Boolean = DialogHelper.HideToolWindows(ResourceLoader.GetString(155480), pname, True)
            bProgressOpen = True

            ' A False result adds an error built from a resource prefix, the display name and
            ' pMsg. It then makes the two closing calls and returns.
            If Not PolygonGeneralizer.GeneratePolyCharacteristics(pInFeatureclass, BooAddDimensions, BooCentroidTotherFeature, Decimals) Then
                message.AddError(2, ResourceLoader.GetString(153836) + pname + pMsg)
                Dim bop1 As Boolean = DialogHelper.HideToolWindows(ResourceLoader.GetString(54021), pname, True)
                Dim bop1b As Boolean = DialogHelper.HideToolWindows(ResourceLoader.GetString(54036), "", False)
                Return
            End If

            ' On success the same closing pair runs as on the failure path; only the first
            ' resource string differs.
            Dim book As Boolean = DialogHelper.HideToolWindows(ResourceLoader.GetString(54127), pname, True)
            Dim bok1 As Boolean = DialogHelper.HideToolWindows(ResourceLoader.GetString(54036), "", False)


        Catch ex As Exception
            ' Any exception becomes an error carrying the exception text. The closing call runs
            ' only if the opening call had completed.
            message.AddError(2, ResourceLoader.GetString(184724) + Err.Description)
            If bProgressOpen Then DialogHelper.HideToolWindows(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
#End Region

End Class
End Namespace
