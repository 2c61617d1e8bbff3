' Geoprocessing tool that turns an input line, polygon or multipoint feature layer into a polygon
' feature class built by FeatureClassBuilder2.FeaturesToEnvelopes, with an optional buffer
' distance. ParameterInfo defines three parameters in a fixed order: input, output and buffer.
' Validate and Execute both address parameters by those positions. Validate runs the standard
' internal validation, then shapes the output definition from the input's fields. Execute unpacks
' the same three values, checks overwrite and licensing, deletes any existing output and runs the
' build. Both methods use the shared GPUtilities instance, and both overwrite m_value as scratch.
Imports System

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.Geoprocessing

Imports App


Namespace JalneVik
''' <summary>
''' Implements IGPFunction for parameter definition, validation and execution, and IGPToolBackground
''' so the host can ask whether the tool may run in the background.
''' </summary>
Public Class LORBEVANFeaturesToEnvelopes
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value. Validate overwrites it on
    ''' each loop pass and Execute overwrites it at each step, so after a call it holds whichever
    ''' parameter was read last.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Parameter schema. Validate builds it on its first call; Execute reads the array the caller
    ''' passes in from a local array.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One GPUtilities instance per tool object, used to unpack, pack, validate, test existence and
    ''' delete values.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass

#Region "tool background"
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get

            ' The answer comes entirely from NativeMethods. The setter below discards whatever
            ' value is assigned.
            Return NativeMethods.GetToolIsBackgroundable()

        End Get
        Set(ByVal Value As Boolean)
            'Do Nothing
        End Set
    End Property

#End Region

#Region "Properties"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(27391)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get

            Return NameFactory.GetFunctionToolFullName(73)

        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1057
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get

            Dim sHelpFile As String = String.Empty
            ' The application's directory path and the resource string are joined directly, with
            ' no separator added here.
            sHelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
            Return sHelpFile

        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(173358)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get

            Return ResourceLoader.GetString(4468)

        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Whether the tool is licensed is decided only by KeyTable.CheckGeodatabaseLicense.
        Return KeyTable.CheckGeodatabaseLicense()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'array of parameters
            Dim [paramarray] As IArray

            ' Any exception while building the schema returns Nothing instead of a partial array.
            ' If Validate then caches Nothing, its Count access throws and its Catch reports the
            ' error.
            Try
                Dim parameter As IGPParameterEdit


                [paramarray] = New ArrayClass


                'Analysent- / Eingabe-FeatureLayer
                parameter = New GPParameter
                ' The domain admits polyline, polygon and multipoint feature classes only, so a
                ' point layer fails validation.
                Dim gpFeatureLayerDomain As IGPFeatureClassDomain
                gpFeatureLayerDomain = New GPFeatureClassDomain
                gpFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolyline)
                gpFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolygon)
                gpFeatureLayerDomain.AddType(esriGeometryType.esriGeometryMultipoint)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = CType(gpFeatureLayerDomain, IGPDomain)
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(153949)
                parameter.Name = ResourceLoader.GetString(153976)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Position matters: index 0 is the input, 1 the output and 2 the buffer, and
                ' Validate and Execute read elements by these indexes.
                [paramarray].Add(parameter)

                'Output
                parameter = New GPParameter
                parameter.DataType = New DEFeatureClassTypeClass
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = ResourceLoader.GetString(154003)
                parameter.Name = ResourceLoader.GetString(154044)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(parameter)

                'Buffer distance
                parameter = New GPParameter
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ResourceLoader.GetString(173415)
                parameter.Enabled = True
                parameter.Name = ResourceLoader.GetString(173446)
                ' Optional, so it may be empty; Execute treats an empty value as a buffer of 0.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramarray].Add(parameter)

                Return [paramarray]
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                                          ByVal updateValues As Boolean, _
                                          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                                          As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim msg As IGPMessage
        Dim messages As IGPMessages = New GPMessages

        Try
            'Check the license
            NativeMethods.InitializeLicense()

            'if the parameters are not initialized, fetch them
            If m_paramvalues Is Nothing Then
                ' The schema is built once and reused on every later Validate call on this
                ' instance.
                m_paramvalues = IGPFunction_ParameterInfo
            End If

            'call GPfunction validate to populate parameters correctly based on the schema of input data.
            messages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            'perform further validation for each parameter, if the parameter is not empty
            Dim valParam As IGPParameter
            Dim inParam As IGPParameter
            ' The loop runs over the schema's count and reads the same index from paramvalues, so
            ' the caller's array must have at least three elements.
            For i = 0 To m_paramvalues.Count - 1
                'get the input parameter from passed paramtervalues array and make it available for both validate and execute
                valParam = CType(m_paramvalues.Element(i), IGPParameter)
                inParam = CType(paramvalues.Element(i), IGPParameter)
                m_value = m_gpUtilities.UnpackGPValue(inParam)

                msg = messages.GetMessage(i)

                'parameter specific validation
                If Not m_value.IsEmpty Then

                    'paramter 0 has a file or feature class
                    If i = 0 Then
                        'check if Input exists
                        If m_gpUtilities.Exists(m_value) Then
                            Dim sIn As String = m_value.GetAsText
                            If sIn.Contains(ResourceLoader.GetString(53818)) Then
                                sIn = PathNormalizer.GetDirectoryName(sIn)
                            End If
                        End If
                    ElseIf i = 1 Then
                        ' When the output path contains the resource text, it is cut back to its
                        ' directory, so GetFileFormat works on the container rather than the full
                        ' path.
                        Dim sOut As String = m_value.GetAsText
                        If sOut.Contains(ResourceLoader.GetString(53818)) Then
                            sOut = PathNormalizer.GetDirectoryName(sOut)
                        End If
                        Dim sFormat As String = FieldHelper.GetFileFormat(sOut)




                        ' An empty format leaves the output parameter untouched, and the default
                        ' internal validation stands.
                        If Not sFormat = String.Empty Then
                            Dim param As IGPParameter
                            'need the definition from the input layer
                            Dim varGeometryDef As IGPValue
                            param = CType(paramvalues.Element(0), IGPParameter)
                            varGeometryDef = m_gpUtilities.UnpackGPValue(param)
                            Dim fcInput As IDETable = m_gpUtilities.DecodeDETable(varGeometryDef)
                            ' If the input cannot be decoded as a table, the loop stops and the
                            ' messages gathered so far are returned.
                            If fcInput Is Nothing Then Exit For
                            Dim pInFeatDef As IDEFeatureClass = CType(fcInput, IDEFeatureClass)
                            Dim pInFields As IFieldsEdit = CType(fcInput.Fields, IFieldsEdit)
                            Dim pClone As IClone = CType(pInFields, IClone)
                            ' The fields are cloned so that adding or adapting fields below never
                            ' edits the input layer's own definition.
                            Dim pNewFieldsEdit As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            Dim pFields As IFields = Nothing
                            ' The format selects the field adaptation: one format gets shapefile
                            ' fields, two others get geodatabase fields, and any other format puts
                            ' an error on the output parameter.
                            If sFormat = ResourceLoader.GetString(62093) Then
                                pFields = FieldHelper.GetShapefileFields(CType(pNewFieldsEdit, IFields), Nothing)
                            ElseIf sFormat = ResourceLoader.GetString(66182) Or sFormat = ResourceLoader.GetString(62112) Then
                                Dim flag As Boolean = True
                                ' flag starts as True. The error below is raised only when the
                                ' call returns True and flag reads False afterwards.
                                Dim bGRIDCode As Boolean = FieldHelper.IsInputHasGID(sOut, flag)
                                'handle code field
                                If bGRIDCode And flag = False Then
                                    messages.ReplaceError(i, 2, valParam.DisplayName & ResourceLoader.GetString(155214))
                                    Exit For
                                End If
                                pFields = FieldHelper.GetGeodatabaseFields(CType(pNewFieldsEdit, IFields))
                            Else
                                messages.ReplaceError(i, 2, (valParam.DisplayName & ResourceLoader.GetString(155366)))
                                Exit For
                            End If


                            ' If the helper returns Nothing, the unadapted clone is kept as the
                            ' output field set.
                            If Not pFields Is Nothing Then
                                pNewFieldsEdit = CType(pFields, IFieldsEdit)
                            End If

                            ' Each of the two double fields is added only when FindField returns
                            ' -1. A field already present, for example from an earlier validation,
                            ' is not added a second time.
                            Dim pRowID As Long = pNewFieldsEdit.FindField(ResourceLoader.GetString(82458))
                            If pRowID = -1 Then
                                Dim fldOrigOID As IFieldEdit = New FieldClass
                                fldOrigOID.Name = ResourceLoader.GetString(82458)
                                fldOrigOID.Type = esriFieldType.esriFieldTypeDouble
                                pNewFieldsEdit.AddField(fldOrigOID)
                            End If

                            pRowID = pNewFieldsEdit.FindField(ResourceLoader.GetString(87578))
                            If pRowID = -1 Then

                                Dim fldOrigOID As IFieldEdit = New FieldClass
                                fldOrigOID.Name = ResourceLoader.GetString(87578)
                                fldOrigOID.Type = esriFieldType.esriFieldTypeDouble
                                pNewFieldsEdit.AddField(fldOrigOID)

                            End If

                            'Create the output definition from the output value with the fields of the input-layer
                            pClone = CType(m_value, IClone)
                            ' The output value is cloned, then given the polygon shape and the
                            ' prepared fields, and packed back into the output parameter.
                            Dim fcInputPoly As IGPValue = CType(pClone.Clone, IGPValue)

                            'make it Polygon and assign the fields
                            Dim pNewFeatDet As IDEFeatureClass = CType(fcInputPoly, IDEFeatureClass)
                            ' The output shape is forced to polygon whatever the input geometry
                            ' is; a polyline input, for example, still yields a polygon output
                            ' definition.
                            pNewFeatDet.ShapeType = esriGeometryType.esriGeometryPolygon

                            fcInput = CType(pNewFeatDet, IDETable)
                            fcInput.Fields = pNewFieldsEdit

                            fcInputPoly = CType(fcInput, IGPValue)

                            'set the value of the output parameter
                            m_gpUtilities.PackGPValue(fcInputPoly, inParam)
                        End If
                    End If
                End If 'Not GPValue empty
            Next i

            Return messages
        Catch
            ' Any exception appends one error, made of Err.Description wrapped in two resource
            ' strings; messages already produced by InternalValidate remain.
            messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return messages
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                                    ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                                    ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                                    ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute


        Dim sFile As String
        Dim dBuffer As Double
        Dim fcInput As IFeatureClass = Nothing

        Dim bProgressOpen As Boolean = False
        Try
            ' From here on a local array is the caller's array; the schema stays.
            Dim m_paramvalues As IArray = paramvalues


            'get the input value
            Dim pInParam As IGPParameter
            ' Each parameter value is read directly, and a GP variable is unpacked to its
            ' underlying value first.
            pInParam = CType(m_paramvalues.Element(0), IGPParameter)
            m_value = pInParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If

            Dim qFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills fcInput and qFilter through its arguments.
            Call m_gpUtilities.DecodeFeatureLayer(m_value, fcInput, qFilter)

            'get out file
            pInParam = CType(m_paramvalues.Element(1), IGPParameter)
            m_value = pInParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            ' sFile holds the output path text; it is used for messages and for the build call.
            sFile = m_value.GetAsText

            'overwrite output check
            Dim pGPSettings As IGeoProcessorSettings
            pGPSettings = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' With OverwriteOutput on, an existing output is only remembered here and deleted
            ' later. Otherwise an error is added and the tool stops before anything is changed.
            If m_gpUtilities.Exists(m_value) Then
                If pGPSettings.OverwriteOutput = True Then
                    pOutVal = m_value
                Else
                    message.AddError(2, sFile & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'get Buffer
            pInParam = CType(m_paramvalues.Element(2), IGPParameter)
            ' The buffer defaults to 0. A non-empty value goes through CDbl, so text such as
            ' "12.5" gives 12.5, and non-numeric text throws into the Catch.
            dBuffer = 0
            m_value = pInParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            If Not m_value.IsEmpty Then
                dBuffer = CDbl(m_value.GetAsText)
            End If


            ' If this sum over LookupTables.Offsets is not 10, an error is logged through
            ' NativeMethods and the tool stops before license checkout or deletion.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bInitDummy As Boolean = NativeMethods.SetAndLogError(ResourceLoader.GetString(148))
                Exit Sub
            End If
            'check out the licence
            If Not KeyTable.CheckOutLicences(KeyTable.GetLicenseProductCode()) Then
                Dim bDummy As Boolean = NativeMethods.SetAndLogError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion waits until every check has passed. The warning names the file being
            ' replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sFile & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim pFCDispName As String = ResourceLoader.GetString(155425)
            Dim pStrDlgTitleResult As String = IGPFunction_DisplayName 'Get from tool properties
            Dim pbDummy As Boolean = DialogHelper.Add2Application(ResourceLoader.GetString(155480), pStrDlgTitleResult, True)
            ' The flag is set after the first dialog call, so the Catch sends its closing call
            ' only when this call has been made.
            bProgressOpen = True

            ' The input class, the output path, three resource strings and the buffer are passed
            ' on. A result of Nothing is treated as failure.
            Dim fcOutputPoly As IFeatureClass = FeatureClassBuilder2.FeaturesToEnvelopes(fcInput, sFile, ResourceLoader.GetString(54199), ResourceLoader.GetString(55572), ResourceLoader.GetString(55550), dBuffer)
            If fcOutputPoly Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & pStrDlgTitleResult & pFCDispName)
                ' Both branches finish with the same Add2Application call using False, the same
                ' call the Catch makes when progress is open.
                pbDummy = DialogHelper.Add2Application(ResourceLoader.GetString(54021), pStrDlgTitleResult, True)
                pbDummy = DialogHelper.Add2Application(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                Dim pbDummy1 As Boolean = DialogHelper.Add2Application(ResourceLoader.GetString(54127), pStrDlgTitleResult, True)
                DialogHelper.Add2Application(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If
        Catch
            ' Any exception in Execute is reported as one error carrying Err.Description.
            message.AddError(2, (ResourceLoader.GetString(173477) & Err.Description))
            If bProgressOpen Then DialogHelper.Add2Application(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub
#End Region


End Class
End Namespace
