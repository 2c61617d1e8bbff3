' Defines a geoprocessing tool that creates an output feature class of tiles covering a
' rectangular extent, using a chosen coordinate system, layout, tile shape, size and units.
' ParameterInfo declares eight parameters in a fixed order, and both Validate and Execute address
' values by those positions, so reordering the list means changing both methods. Validate prepares
' the output schema and, when a feature layer is picked, fills the extent from that layer's
' dataset. Execute reads and normalizes every value and runs the license checks. It removes an
' existing output only when overwriting is allowed, then hands the work to
' FeatureClassFactory.CreateTilesExtent while reporting status through DialogHelper.
Imports System.Runtime.CompilerServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
''' <summary>
''' Instances keep state between Validate calls: the cached parameter list and the last feature
''' layer value seen, so the extent is filled only when the layer value changes.
''' </summary>
Public Class LORBEVANCreateTilesExtent
    Implements IGPFunction, IGPToolBackground
    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value; Validate and Execute each
    ''' overwrite it per position, so its content is meaningful only within the step that set it.
    ''' </summary>
    Private pInType As IGPValue
    ''' <summary>
    ''' Parameter definitions built by ParameterInfo on the first Validate call and reused
    ''' afterwards; Execute declares a local of the same name that hides this field and holds the
    ''' runtime values instead.
    ''' </summary>
    Private pInArgArray As IArray
    Private pGPUtil As IGPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Last feature layer value seen at position 3 in Validate, compared by reference so the extent
    ''' at position 4 is recomputed only when a different value object arrives.
    ''' </summary>
    Private pOutType As IGPValue = Nothing

#Region "IGPToolBackground interface"
    ''' <summary>
    ''' The setter discards assignments; the getter asks NativeMethods.IsBackgroundEnabled on each
    ''' read.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            CanRunInBackground = NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

#End Region

#Region "IGPFunction interface Members"
    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            DisplayName = ResourceLoader.GetString(46870)
        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            FullName = CType(NameFactory.CreateFunctionFullName(121), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            HelpContext = 1040
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)> Get
            HelpFile = My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            MetadataFile = ResourceLoader.GetString(188753)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Name = ResourceLoader.GetString(6652)
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            DialogCLSID = Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        GetRenderer = Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        IsLicensed = KeyTable.GpLicensed()
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        ' Return a pre-defined array of parameter info.  Each parameter
        '  info says what sort of data the parameter expects.  The
        '  validate method is called to check the type & content of the
        '  actual values supplied by the user.
        ' Create the parameters.

        Get
            ' A fresh array is built on every read; if any step throws, the property returns
            ' Nothing instead of a partial list.
            Try
                ' Positions in this array are 0 output, 1 coordinate system, 2 layout, 3 feature
                ' layer, 4 extent, 5 shape, 6 size and 7 units, and these are the indexes Validate
                ' and Execute use.
                Dim paramvarray As IArray = New ArrayClass
                ' Output feature class
                Dim newparam As IGPParameterEdit = New GPParameterClass
                newparam.DataType = New DEFeatureClassType
                newparam.Value = New DEFeatureClass
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                newparam.DisplayName = ResourceLoader.GetString(154003)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(154044)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramvarray.Add(newparam)
                '----------------------------------------------------------
                ' 1) coordinate system
                newparam = New GPParameterClass
                newparam.DataType = New GPSpatialReferenceType
                newparam.Value = New GPSpatialReference
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                newparam.DisplayName = ResourceLoader.GetString(156876)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(158522)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paramvarray.Add(newparam)
                '------------------------------------------------------
                'Layout
                newparam = New GPParameterClass
                newparam.DataType = New GPStringType
                newparam.Value = New GPString
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                newparam.DisplayName = ResourceLoader.GetString(188806)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(188827)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Layout codes and display names are the same text, so the value Execute reads is
                ' the code text itself.
                Dim layoutdom As IGPCodedValueDomain = New GPCodedValueDomain
                layoutdom.AddStringCode(ResourceLoader.GetString(60875), ResourceLoader.GetString(60875))
                layoutdom.AddStringCode(ResourceLoader.GetString(60890), ResourceLoader.GetString(60890))
                layoutdom.AddStringCode(ResourceLoader.GetString(60903), ResourceLoader.GetString(60903))
                newparam.Domain = layoutdom
                paramvarray.Add(newparam)
                '-----------------------------------------------------------
                ' 2) Input feature layer
                newparam = New GPParameterClass
                newparam.DataType = New GPFeatureLayerType
                newparam.Value = New GPFeatureLayer
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                newparam.DisplayName = ResourceLoader.GetString(188848)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(188881)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paramvarray.Add(newparam)
                '------------------------------------------------------------
                ' 3) Input Extent
                newparam = New GPParameterClass
                newparam.DataType = New GPEnvelopeType
                newparam.Value = New GPEnvelope
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                newparam.DisplayName = ResourceLoader.GetString(188914)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(188914)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Links the extent to the feature layer parameter by that parameter's Name, which
                ' must stay identical to the Name set at position 3.
                newparam.AddDependency(ResourceLoader.GetString(188881))
                paramvarray.Add(newparam)

                '--------------------------------------------------------
                'Shape 
                newparam = New GPParameterClass
                newparam.DataType = New GPStringType
                newparam.Value = New GPString
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                newparam.DisplayName = ResourceLoader.GetString(179985)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(180016)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Here codes and display names come from different strings; Execute falls back to
                ' the third code, 57685, when the text it reads matches none of its accepted
                ' names.
                Dim shapedom As IGPCodedValueDomain = New GPCodedValueDomain
                shapedom.AddStringCode(ResourceLoader.GetString(57645), ResourceLoader.GetString(180047))
                shapedom.AddStringCode(ResourceLoader.GetString(57664), ResourceLoader.GetString(180100))
                shapedom.AddStringCode(ResourceLoader.GetString(57685), ResourceLoader.GetString(180161))
                newparam.Domain = shapedom
                paramvarray.Add(newparam)
                '--------------------------------------------------------------
                'Rectangle Dimension
                newparam = New GPParameterClass
                ' Declared as a double, but Execute reads it as text and checks IsNumeric before
                ' converting.
                newparam.DataType = New GPDoubleType
                newparam.Value = New GPDouble
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                newparam.DisplayName = ResourceLoader.GetString(180184)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(180184)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramvarray.Add(newparam)
                '--------------------------------------------------------------
                'Units
                newparam = New GPParameterClass
                newparam.DataType = New GPStringType
                newparam.Value = New GPString
                newparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                newparam.DisplayName = ResourceLoader.GetString(188927)
                newparam.Enabled = True
                newparam.Name = ResourceLoader.GetString(188927)
                newparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Execute falls back to the first of these two codes when the units text matches
                ' neither of its accepted strings.
                Dim unitsdom As IGPCodedValueDomain = New GPCodedValueDomain
                unitsdom.AddStringCode(ResourceLoader.GetString(59712), ResourceLoader.GetString(59712))
                unitsdom.AddStringCode(ResourceLoader.GetString(61018), ResourceLoader.GetString(61018))
                newparam.Domain = unitsdom
                paramvarray.Add(newparam)
                ParameterInfo = paramvarray
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard validation first, then walks every position and acts only on
    ''' non-empty values: position 0 gets a derived output schema, and position 3 may populate
    ''' position 4. Positions 1, 2 and 4 get no extra checks. The returned messages are replaced by
    ''' a second validation pass whenever the extent is filled.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, _
                            ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim index As Integer
        Dim gpParam, gpParam2 As IGPParameter
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Dim pMsg As IGPMessage

        Try
            NativeMethods.AoInitialize()
            ' Definitions are built once per instance and kept, so later calls on the same
            ' instance reuse the same parameter objects.
            If pInArgArray Is Nothing Then
                pInArgArray = ParameterInfo
            End If

            pGPMessages = pGPUtil.InternalValidate(pInArgArray, paramvalues, updateValues, True, envMgr)

            'At this point we can change the properties of the output
            ' Now let's test the validity of the values in each param
            For index = 0 To pInArgArray.Count - 1
                gpParam = pInArgArray.Element(index)
                gpParam2 = paramvalues.Element(index)
                ' Values may arrive wrapped in variables; unpacking gives the underlying value,
                ' whose emptiness decides whether any per-position work runs.
                pInType = pGPUtil.UnpackGPValue(gpParam2)
                pMsg = pGPMessages.GetMessage(index)
                If Not pInType.IsEmpty Then
                    If index = 0 Then
                        Dim polyFName As String = pInType.GetAsText
                        ' Paths containing this marker string are reduced to a table name before
                        ' the file name is taken; an empty file name skips the schema step and
                        ' leaves the output value untouched.
                        If polyFName.Contains(ResourceLoader.GetString(53818)) Then
                            polyFName = PathNormalizer.FullFilePathToTableName(polyFName)
                        End If
                        Dim outputName As String = FieldHelper.GetFileName(polyFName)
                        If outputName <> String.Empty Then
                            'Var intype is the output feature class name
                            'Create a field set that will be the output fields
                            Dim outfields As IFields = New Fields
                            Dim ioutfc As IFieldsEdit = outfields
                            Dim fidx As Long = outfields.FindField(ResourceLoader.GetString(54745))

                            If fidx = -1 Then
                                Dim outfield As IFieldEdit = New Field
                                outfield.Name = ResourceLoader.GetString(54745)
                                outfield.Type = esriFieldType.esriFieldTypeGeometry
                                ioutfc.AddField(outfield)

                            End If
                            fidx = outfields.FindField(ResourceLoader.GetString(64580))
                            If fidx = -1 Then
                                Dim outfield As IFieldEdit = New Field
                                outfield.Name = ResourceLoader.GetString(64580)
                                outfield.Type = esriFieldType.esriFieldTypeInteger
                                ioutfc.AddField(outfield)
                            End If

                            fidx = outfields.FindField(ResourceLoader.GetString(121932))
                            If fidx = -1 Then
                                Dim outfield As IFieldEdit = New Field
                                outfield.Name = ResourceLoader.GetString(121932)
                                outfield.Type = esriFieldType.esriFieldTypeDouble
                                ioutfc.AddField(outfield)

                            End If
                            'Ok, now we need to set the feature class properties.
                            Dim pGPValueOut As IGPValue
                            ' The output value is cloned so the schema and shape type are set on a
                            ' copy, which is then packed back into the same parameter value
                            ' object.
                            Dim pClone As IClone = pInType

                            pGPValueOut = pClone.Clone

                            Dim pdefc As IDEFeatureClass = pGPValueOut
                            ' Var in2 is the layout
                            Dim gpParam3 As IGPParameter = paramvalues.Element(2)
                            Dim in2 As IGPValue = pGPUtil.UnpackGPValue(gpParam3)

                            Dim inType2 As String = in2.GetAsText
                            If inType2 = ResourceLoader.GetString(9338) Then
                                pdefc.ShapeType = esriGeometryType.esriGeometryPolyline
                            ElseIf inType2 = ResourceLoader.GetString(9171) Then
                                pdefc.ShapeType = esriGeometryType.esriGeometryPolygon
                            End If
                            Dim pdet As IDETable = CType(pdefc, IDETable)
                            pdet.Fields = outfields
                            pGPValueOut = pdet
                            pGPUtil.PackGPValue(pGPValueOut, gpParam2)
                        End If

                    ElseIf index = 1 Then
                        ' 1) coordinate system

                    ElseIf index = 2 Then

                    ElseIf index = 3 Then
                        ' 3) Feature layer.
                        If pGPUtil.Exists(pInType) Then
                            ' Work happens only when the unpacked object differs by reference from
                            ' the one stored last time, so repeated passes with the same object
                            ' leave the extent alone.
                            If pOutType IsNot pInType Then
                                pOutType = pInType
                                gpParam2 = paramvalues.Element(4)
                                ' A user-edited extent is never overwritten; only an untouched
                                ' extent at position 4 is replaced with the full extent of the
                                ' layer's feature class.
                                If Not gpParam2.Altered Then
                                    Dim outGPFL As IFeatureClass = Nothing
                                    ' DecodeFeatureLayer yields the layer's feature class, which
                                    ' is then read as an IGeoDataset to get its Extent.
                                    pGPUtil.DecodeFeatureLayer(pInType, outGPFL, Nothing)
                                    Dim env As IGeoDataset = outGPFL
                                    Dim gpEnvelope As New GPEnvelope
                                    gpEnvelope.Extent = env.Extent
                                    Dim gpValOut As IGPValue = gpEnvelope
                                    pGPUtil.PackGPValue(gpValOut, gpParam2)
                                    ' Workaround, rebuild validate because the first pass will sometimes
                                    ' give a wrong error while unpacking the feature class in the envelope.

                                    pGPMessages = pGPUtil.InternalValidate(pInArgArray, paramvalues, updateValues, True, envMgr)
                                End If
                            End If
                        End If
                    ElseIf index = 4 Then

                    End If
                End If
            Next index

            Return pGPMessages

        Catch ex As Exception
            ' Any exception appends error code 2, with the exception description between two
            ' resource strings, to whatever messages were gathered before the failure.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pGPMessages
        End Try

    End Function


    ''' <summary>
    ''' Reads positions 0, 1, 2, 4, 5, 6 and 7 in that order; the feature layer at position 3
    ''' matters only through the extent Validate filled in. Each value may be a variable and is
    ''' unpacked first. Every early exit before the creation call happens before any existing output
    ''' is deleted.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, _
                      ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        ' Holds the numeric size read from position 6 and is passed to the factory as the tile
        ' size.
        Dim outDatasetPath As Double
        Dim SpaRef As ISpatialReference = Nothing
        Dim RectEnv As IEnvelope = Nothing

        ' Tracks whether the status dialog has been opened, so the catch block closes it only in
        ' that case.
        Dim bProgressOpen As Boolean = False
        Try
            ' Get each parameter value
            Dim pInArgArray As IArray = paramvalues
            Dim gpParam As IGPParameter = pInArgArray.Element(0)
            pInType = gpParam.Value
            Dim pInNewFClassName As String
            Dim pGPSettings As IGeoProcessorSettings
            If TypeOf pInType Is IGPVariable Then pInType = pGPUtil.UnpackGPValue(pInType)
            pInNewFClassName = pInType.GetAsText
            pGPSettings = envMgr
            ' With overwrite on, the existing output is deleted before creation. With overwrite
            ' off, an error is added and execution stops.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only marked here; deletion waits until every parameter has
            ' been read and the license checks pass, so a bad size or a failed license leaves the
            ' old data in place.
            If pGPUtil.Exists(pInType) Then
                If pGPSettings.OverwriteOutput Then
                    pOutVal = pInType
                Else
                    message.AddError(2, pInNewFClassName & ResourceLoader.GetString(153605))
                    Exit Sub
                End If


            End If
            gpParam = pInArgArray.Element(1)
            'Coordinate system.
            pInType = gpParam.Value
            If TypeOf pInType Is IGPVariable Then pInType = pGPUtil.UnpackGPValue(pInType)
            ' An empty coordinate system becomes an UnknownCoordinateSystem rather than Nothing.
            If pInType.IsEmpty Then
                SpaRef = New UnknownCoordinateSystem
            Else
                Dim pgpspatialRef As IGPSpatialReference = pInType
                SpaRef = pgpspatialRef.SpatialReference

            End If
            gpParam = pInArgArray.Element(2)
            'Layout.
            pInType = gpParam.Value
            If TypeOf pInType Is IGPVariable Then pInType = pGPUtil.UnpackGPValue(pInType)
            Dim svar = pInType.GetAsText
            ' The comparison uses the lowercased text, but a match keeps svar in its original
            ' casing; any unmatched text, including empty, becomes the layout code 60890.
            Select Case LCase(svar)
                Case ResourceLoader.GetString(124182), ResourceLoader.GetString(124199), ResourceLoader.GetString(124212)
                Case Else
                    svar = ResourceLoader.GetString(60890)
            End Select

            gpParam = pInArgArray.Element(4)
            'Extent.
            pInType = gpParam.Value
            If TypeOf pInType Is IGPVariable Then pInType = pGPUtil.UnpackGPValue(pInType)
            ' An empty extent leaves RectEnv as Nothing, and that Nothing is passed to the factory
            ' unchanged.
            If Not pInType.IsEmpty Then

                Dim gpEnv As IGPEnvelope = pInType
                RectEnv = gpEnv.Extent

            End If
            gpParam = pInArgArray.Element(5)
            'Shape.
            pInType = gpParam.Value
            If TypeOf pInType Is IGPVariable Then pInType = pGPUtil.UnpackGPValue(pInType)
            Dim sShape As String = pInType.GetAsText
            ' As with layout, a match keeps the original text, and anything else falls back to
            ' shape code 57685.
            Select Case LCase(sShape)
                Case ResourceLoader.GetString(124227), _
                     ResourceLoader.GetString(188950), _
                     ResourceLoader.GetString(55550)
                Case Else
                    sShape = ResourceLoader.GetString(57685)
            End Select

            gpParam = pInArgArray.Element(6)
            'Size.
            pInType = gpParam.Value
            If TypeOf pInType Is IGPVariable Then pInType = pGPUtil.UnpackGPValue(pInType)
            ' IsNumeric and the implicit String to Double conversion both use the current culture.
            ' If the check fails, an error is added and execution stops.
            If IsNumeric(pInType.GetAsText) Then

                ' For example, the text 250 passes IsNumeric and converts to 250.0; zero or
                ' negative values also pass, since no range check is made here.
                outDatasetPath = pInType.GetAsText


            Else
                message.AddError(2, ResourceLoader.GetString(188971))
                Exit Sub
            End If

            gpParam = pInArgArray.Element(7)

            'Units.
            pInType = gpParam.Value
            If TypeOf pInType Is IGPVariable Then pInType = pGPUtil.UnpackGPValue(pInType)

            Dim UnitsStr As String = pInType.GetAsText

            ' Units fall back to code 59712 when the lowercased text matches neither accepted
            ' string.
            Select Case LCase(UnitsStr)
                Case ResourceLoader.GetString(124246), ResourceLoader.GetString(124722)
                Case Else
                    UnitsStr = ResourceLoader.GetString(59712)
            End Select
            ' Both license checks run after parsing but before deletion; either failure raises the
            ' native license error and stops without touching the output.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.CreateLicFailErr(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If KeyTable.IsLicenseValid(KeyTable.GpGetLicense()) = False Then
                NativeMethods.CreateLicFailErr(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Warns and deletes only when overwriting was approved at the earlier existence check.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pInNewFClassName & ResourceLoader.GetString(153542))
                pGPUtil.Delete(pOutVal)
            End If

            Dim OutputCsr As IFeatureClass

            Dim sTaskFailed As String = ResourceLoader.GetString(155425)
            Dim DialogCaption As String = DisplayName
            ' Status is shown before the flag is set and the factory is called, so the catch block
            ' can close the dialog if creation throws.
            DialogHelper.SetLastStatus(ResourceLoader.GetString(155480), DialogCaption, True)
            bProgressOpen = True
            ' The factory receives the output name as text, the envelope or Nothing, the spatial
            ' reference, the normalized layout, units and shape, and the size; a Nothing result is
            ' the only failure signal besides an exception.
            OutputCsr = FeatureClassFactory.CreateTilesExtent(pInNewFClassName, RectEnv, SpaRef, svar, UnitsStr, outDatasetPath, sShape)

            ' On failure the status shows 54021 and then closes with 54036, the same closing call
            ' the success path makes.
            If OutputCsr Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & DialogCaption & sTaskFailed)
                DialogHelper.SetLastStatus(ResourceLoader.GetString(54021), DialogCaption, True)
                DialogHelper.SetLastStatus(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If
            DialogHelper.SetLastStatus(ResourceLoader.GetString(54127), DialogCaption, True)
            DialogHelper.SetLastStatus(ResourceLoader.GetString(54036), "", False)



        Catch
            ' The error text appends the exception description, and the dialog is closed only if
            ' it was opened.
            message.AddError(2, ResourceLoader.GetString(189034) & Err.Description)
            If bProgressOpen Then DialogHelper.SetLastStatus(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub


#End Region

End Class
End Namespace
