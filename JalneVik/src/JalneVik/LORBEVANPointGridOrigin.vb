' Defines a geoprocessing tool that builds a grid feature class from a corner, a row and column
' count and an origin. The host reads the parameter list from ParameterInfo, calls Validate as
' values change, then calls Execute with the final values. Validate and Execute both read
' parameters by position, so the order built in ParameterInfo binds all three. Validate caches the
' parameter definitions in a field on its first call and gives the output value a point schema so
' later steps can see its fields before the tool runs. Execute unpacks each value, fills defaults
' for the optional spatial reference and origin Y, runs two gate checks, removes an existing
' output only when overwriting is allowed, and hands everything to
' FeatureClassFactory.CreateIndexGrid.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPToolBackground next to IGPFunction so the host can ask whether the tool may run as
''' a background process.
''' </summary>
Public Class LORBEVANPointGridOrigin
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Written on each pass of the Validate loop, so after Validate returns it holds the unpacked
    ''' value of the last parameter.
    ''' </summary>
    private m_inputValue As IGPValue
    ''' <summary>
    ''' Filled once from ParameterInfo on the first Validate call and reused after that; it is never
    ''' refreshed while this instance lives.
    ''' </summary>
    private m_paramvalues As IArray 'To cache it for Use
    ''' <summary>
    ''' Shared helper for unpacking, packing, validating, checking existence of and deleting
    ''' geoprocessing values in both Validate and Execute.
    ''' </summary>
    private gputilities As New GPUtilities

    'New Function below to access if tool will work in the backgroud Esri 10.1 and higher
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' Values assigned through the setter are discarded; the getter always asks
            ' NativeMethods.IsBackgroundEnabled.
            CanRunInBackground = NativeMethods.IsBackgroundEnabled()
        End Get
        Set(value As Boolean)
        End Set
    End Property


    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(24128)
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from NameFactory, which this tool passes the number 62.
            FullName = CType(NameFactory.CreateName(62), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            HelpContext = 1095
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            HelpFile = My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = ResourceLoader.GetString(189532)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = ResourceLoader.GetString(4013)
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the host to build its own default dialog from
            ' ParameterInfo.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The host calls this before running the tool; the answer comes entirely from
        ' KeyTable.CheckLicense.
        IsLicensed = KeyTable.CheckLicense()
    End Function

    ''' <summary>
    ''' Builds a new array of nine parameter definitions on every read. Validate and Execute address
    ''' them by index 0 to 8, so inserting, removing or reordering an entry shifts every index those
    ''' methods rely on.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Each parameter is built with IGPParameterEdit, given a data type and an empty
                ' value of the matching type, then appended; the append order sets its index.
                Dim [paramarray] As IArray : [paramarray] = New ESRI.ArcGIS.esriSystem.Array
                ' Index 0 is the only output parameter and is required.
                Dim outFeatureClass As IGPParameterEdit : outFeatureClass = New GPParameter
                With outFeatureClass
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(154044)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramarray].Add(outFeatureClass)

                ' Index 1 is optional; Execute falls back to an unknown coordinate system when it
                ' is left empty.
                Dim spatialRef As IGPParameterEdit : spatialRef = New GPParameter
                With spatialRef
                    .DataType = New GPSpatialReferenceType
                    .Value = New GPSpatialReference
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(156876)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(158522)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                [paramarray].Add(spatialRef)

                ' Index 2 is a string limited to a coded value domain, so the dialog offers only
                ' the three listed entries.
                Dim geometryType As IGPParameterEdit : geometryType = New GPParameter
                With geometryType
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189349)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189368)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    'Create new coded value domain
                    Dim cvDomain As IGPCodedValueDomain
                    cvDomain = New GPCodedValueDomain
                    'Add coded value domain entries
                    With cvDomain
                        ' Each entry uses the same resource string as its code and its display
                        ' name, which lets Execute compare the parameter text directly against
                        ' these same three strings.
                        .AddStringCode(ResourceLoader.GetString(55801), ResourceLoader.GetString(55801))
                        .AddStringCode(ResourceLoader.GetString(60890), ResourceLoader.GetString(60890))
                        .AddStringCode(ResourceLoader.GetString(60903), ResourceLoader.GetString(60903))
                    End With
                    'Set the parameter's domain
                    .Domain = CType(cvDomain, IGPDomain)
                End With
                [paramarray].Add(geometryType)

                ' Indices 3 and 4 are doubles; Validate applies no sign check to them, while
                ' indices 5 to 8 are checked for negative values.
                Dim cornerX As IGPParameterEdit : cornerX = New GPParameter
                With cornerX
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189126)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189143)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramarray].Add(cornerX)

                Dim cornerY As IGPParameterEdit : cornerY = New GPParameter
                With cornerY
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189160)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189177)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramarray].Add(cornerY)

                ' Indices 5 and 6 are longs; Execute converts their text with CInt, so values
                ' outside the Integer range make Execute fail into its Catch.
                Dim numRows As IGPParameterEdit : numRows = New GPParameter
                With numRows
                    .DataType = New GPLongType
                    .Value = New GPLong
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189194)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189223)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramarray].Add(numRows)

                Dim numColums As IGPParameterEdit : numColums = New GPParameter
                With numColums
                    .DataType = New GPLongType
                    .Value = New GPLong
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189252)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189275)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramarray].Add(numColums)

                Dim originX As IGPParameterEdit : originX = New GPParameter
                With originX
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189387)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189412)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramarray].Add(originX)

                ' Index 8 is the only optional numeric parameter; when left empty Execute reuses
                ' the value at index 7.
                Dim originY As IGPParameterEdit : originY = New GPParameter
                With originY
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(189437)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(189458)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                [paramarray].Add(originY)

                ParameterInfo = [paramarray]
            Catch
                ' Any failure while building the list returns Nothing, which then makes Validate
                ' fail when it reads the cached list.
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard validation first, then adds tool-specific work on top of the returned
    ''' messages: it attaches a schema to the output value and flags negative numbers at indices 5
    ''' to 8. The message list always holds one message per parameter, so index i in the loop lines
    ''' up with parameter i.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim gpMessages As IGPMessages : gpMessages = New GPMessages

        Try
            ' Called before any parameter work so the native layer is ready for the checks that
            ' follow.
            NativeMethods.EnsureInitialized()

            'Cache the parameters for use in the schema callback function
            If m_paramvalues Is Nothing Then
                ' Caching keeps one set of parameter definitions; reading ParameterInfo each time
                ' would build a fresh array on every call.
                m_paramvalues = ParameterInfo
            End If

            ' InternalValidate compares the cached definitions with the current values and returns
            ' the messages this method then edits by index.
            gpMessages = gputilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            Dim currentParam As IGPParameter
            Dim inputParam As IGPParameter
            Dim paramMessage As IGPMessage

            Dim paramIndex As Integer = 0
            ' Walks the cached definitions and the current values in step, so both arrays must
            ' have the same length and order.
            While paramIndex < m_paramvalues.Count
                currentParam = m_paramvalues.Element(paramIndex)
                inputParam = paramvalues.Element(paramIndex)
                ' Unpacking resolves model variables to their underlying values, so the checks
                ' below see real data rather than a variable wrapper.
                Dim newValue As IGPValue = gputilities.UnpackGPValue(inputParam)
                m_inputValue = newValue
                paramMessage = gpMessages.GetMessage(paramIndex)
                ' Empty values are skipped, which is how optional parameters left blank pass
                ' without a sign check.
                If Not newValue.IsEmpty Then
                    Select Case paramIndex
                        Case 0 'Output table
                            'Replacing vars to avoid error 000732 when build is var and paths are put in quotes
                            Dim outName As String = newValue.GetAsText
                            ' When the output text contains the marker string, PathNormalizer
                            ' rewrites those markers before the directory is taken from the path.
                            If outName.Contains(ResourceLoader.GetString(53818)) = True Then
                                outName = PathNormalizer.ReplaceMarkers(outName)
                            End If
                            Dim outDir As String = FieldHelper.OutputDirectory(outName)
                            ' With no output directory the schema is not attached, and the output
                            ' value is left as the user entered it.
                            If outDir <> String.Empty Then
                                ' The field collection starts empty, so each FindField below
                                ' returns -1 and all three fields are added every time; the checks
                                ' only matter if fields are added beforehand.
                                Dim outputFieldS As IFieldsEdit : outputFieldS = New Fields
                                Dim intFLD As Long
                                intFLD = outputFieldS.FindField(ResourceLoader.GetString(54745))
                                If intFLD = -1 Then
                                    Dim localOIDField As IFieldEdit : localOIDField = New Field
                                    With localOIDField
                                        .Name = ResourceLoader.GetString(54745)
                                        .Type = esriFieldType.esriFieldTypeGeometry
                                    End With
                                    outputFieldS.AddField(localOIDField)
                                End If

                                intFLD = outputFieldS.FindField(ResourceLoader.GetString(64580))
                                If intFLD = -1 Then
                                    Dim longfield1 As IFieldEdit : longfield1 = New Field
                                    With longfield1
                                        .Name = ResourceLoader.GetString(64580)
                                        .Type = esriFieldType.esriFieldTypeInteger
                                    End With
                                    outputFieldS.AddField(longfield1)
                                End If

                                intFLD = outputFieldS.FindField(ResourceLoader.GetString(121932))
                                If intFLD = -1 Then
                                    Dim longfield2 As IFieldEdit : longfield2 = New Field
                                    With longfield2
                                        .Name = ResourceLoader.GetString(121932)
                                        .Type = esriFieldType.esriFieldTypeDouble
                                    End With
                                    outputFieldS.AddField(longfield2)
                                End If

                                ' The value is cloned so the schema changes go onto a copy; the
                                ' copy is then packed back into the parameter.
                                Dim cloneIt As IClone : cloneIt = CType(newValue, IClone)
                                Dim val As IGPValue : val = CType(cloneIt.Clone, IGPValue)
                                Dim gpFeatureClass As IDEFeatureClass : gpFeatureClass = CType(val, IDEFeatureClass)
                                ' Marks the output as a point feature class in the schema shown to
                                ' later steps.
                                gpFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                                Dim gpTable As IDETable : gpTable = CType(gpFeatureClass, IDETable)
                                gpTable.Fields = CType(outputFieldS, IFields)
                                val = CType(gpTable, IGPValue)
                                ' Writing the copy back into the input parameter is what makes the
                                ' point type and fields visible to the host and to tools chained
                                ' after this one.
                                gputilities.PackGPValue(val, inputParam)
                            End If
                        Case 1  '1 coordinate system
                        Case 2  'Geometry type
                        ' Indices 1 to 4 get no checks beyond InternalValidate.
                        Case 3
                        Case 4
                        Case Else
                            ' Indices 5 to 8 land here. For example a row count of -3 gives -3 < 0
                            ' and replaces that parameter's message with an error built from its
                            ' display name; 0 passes. Text that CDbl cannot read throws, and the
                            ' Catch below ends the loop early.
                            If CDbl(newValue.GetAsText) < 0 Then
                                gpMessages.ReplaceError(paramIndex, 2, currentParam.DisplayName & ResourceLoader.GetString(153445))
                            End If
                    End Select
                End If
                paramIndex = paramIndex + 1
            End While
            Validate = gpMessages
        Catch
            ' Any exception in the loop adds one error carrying the exception text, and the
            ' messages gathered so far are still returned.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Validate = gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads all nine parameters by index, unpacking any that are model variables, then creates the
    ''' output through FeatureClassFactory. Every early exit happens before the existing output is
    ''' deleted, except a failure in CreateIndexGrid itself.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Set only below: either the chosen spatial reference or an unknown coordinate system when
        ' index 1 is empty.
        Dim outputSR As ISpatialReference : outputSR = Nothing
        ' Records whether the progress output has been opened, so the Catch closes it only when it
        ' was actually opened.
        Dim bProgressOpen As Boolean = False
        Try
            'Replacing vars to avoid error 000732 when build is var and paths are put in quotes
            Dim m_paramvalues As IArray = paramvalues

            'Variables
            Dim outputFCparam As IGPParameter
            outputFCparam = CType(paramvalues.Element(0), IGPParameter)
            Dim outputFC As IGPValue : outputFC = outputFCparam.Value
            'Replacing vars to avoid error 000732 when build is var and paths are put in quotes
            If TypeOf outputFC Is IGPVariable Then
                ' Model variables are unpacked here as in Validate; every parameter read below
                ' repeats this step before its text is used.
                outputFC = gputilities.UnpackGPValue(outputFC)
            End If

            Dim outputFCName As String : outputFCName = outputFC.GetAsText

            'Get the geoprocessor environments
            Dim geoProcessEnv As IGeoProcessorSettings : geoProcessEnv = CType(envMgr, IGeoProcessorSettings)
            'Find out if we are allowed to overwrite the output
            Dim pOutVal As IGPValue = Nothing
            ' An existing output stops the tool with an error unless the environment allows
            ' overwriting; when it does, the old output is remembered and deleted later.
            If gputilities.Exists(outputFC) Then
                'Get out parameter from the environment
                If geoProcessEnv.OverwriteOutput = True Then
                    pOutVal = outputFC
                Else
                    message.AddError(2, outputFCName & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            Dim spatialrefParam As IGPParameter = CType(paramvalues.Element(1), IGPParameter)
            Dim spatialrefvalue As IGPValue : spatialrefvalue = spatialrefParam.Value
            If TypeOf spatialrefvalue Is IGPVariable Then
                spatialrefvalue = gputilities.UnpackGPValue(spatialrefvalue)
            End If
            ' A blank spatial reference does not fail; the grid is then built with an unknown
            ' coordinate system.
            If spatialrefvalue.IsEmpty Then
                outputSR = New UnknownCoordinateSystem
            Else
                Dim gpSpatialRefValue As IGPSpatialReference : gpSpatialRefValue = CType(spatialrefvalue, IGPSpatialReference)
                outputSR = gpSpatialRefValue.SpatialReference
            End If

            'get geometrytype
            Dim geometryTypestring As String
            Dim paramGeometryType As IGPParameter : paramGeometryType = paramvalues.Element(2)
            Dim geometryType As IGPValue : geometryType = paramGeometryType.Value
            If TypeOf geometryType Is IGPVariable Then
                geometryType = gputilities.UnpackGPValue(geometryType)
            End If
            geometryTypestring = geometryType.GetAsText

            ' Any text that is not one of the three domain entries, including an empty one, is
            ' replaced by the entry at resource 60890, so CreateIndexGrid always gets a known
            ' value.
            If geometryTypestring = ResourceLoader.GetString(60890) Or geometryTypestring = ResourceLoader.GetString(55801) Or geometryTypestring = ResourceLoader.GetString(60903) Then

            Else
                geometryTypestring = ResourceLoader.GetString(60890)
            End If

            Dim paramcellWidth As IGPParameter : paramcellWidth = paramvalues.Element(3)
            Dim cellwidth As IGPValue : cellwidth = paramcellWidth.Value
            If (TypeOf cellwidth Is IGPVariable) Then
                cellwidth = gputilities.UnpackGPValue(cellwidth)
            End If
            ' Index 3 becomes the cell width argument of CreateIndexGrid, and index 4 below the
            ' cell height.
            Dim cellwidthnumber As Double : cellwidthnumber = CDbl(cellwidth.GetAsText)

            Dim paramcellHeigth As IGPParameter : paramcellHeigth = paramvalues.Element(4)
            Dim cellheigth As IGPValue : cellheigth = paramcellHeigth.Value
            'Replacing vars to avoid error 000732 when build is var and paths are put in quotes
            If TypeOf cellheigth Is IGPVariable Then
                cellheigth = gputilities.UnpackGPValue(cellheigth)
            End If
            Dim cellheigthnumber As Double : cellheigthnumber = CDbl(cellheigth.GetAsText)

            Dim paramRows As IGPParameter : paramRows = paramvalues.Element(5)
            Dim rows As IGPValue : rows = paramRows.Value
            'Replacing vars to avoid error 000732 when build is var and paths are put in quotes
            If TypeOf rows Is IGPVariable Then
                rows = gputilities.UnpackGPValue(rows)
            End If
            ' Row and column counts go through CInt; for example the text "12" becomes 12.
            Dim rowsnumber As Integer : rowsnumber = CInt(rows.GetAsText)

            Dim paramColums As IGPParameter : paramColums = paramvalues.Element(6)
            Dim columns As IGPValue : columns = paramColums.Value
            'Replacing vars to avoid error 000732 when build is var and paths are put in quotes
            If TypeOf columns Is IGPVariable Then
                columns = gputilities.UnpackGPValue(columns)
            End If
            Dim columnsnumber As Integer : columnsnumber = CInt(columns.GetAsText)

            Dim paramOriginX As IGPParameter : paramOriginX = paramvalues.Element(7)
            Dim originX As IGPValue : originX = paramOriginX.Value
            'Replacing vars to avoid error 000732 when build is var and paths are put in quotes
            If TypeOf originX Is IGPVariable Then
                originX = gputilities.UnpackGPValue(originX)
            End If
            Dim originXnumber As Double : originXnumber = CDbl(originX.GetAsText)

            Dim paramOriginY As IGPParameter : paramOriginY = paramvalues.Element(8)
            Dim originY As IGPValue : originY = paramOriginY.Value
            If TypeOf originY Is IGPVariable Then
                originY = gputilities.UnpackGPValue(originY)
            End If
            Dim originYnumber As Double
            ' When index 8 is blank the origin Y copies origin X, so an origin X of 100 gives an
            ' origin of (100, 100).
            If originY.IsEmpty = False Then
                originYnumber = CDbl(originY.GetAsText)
            Else
                originYnumber = originXnumber
            End If

            ' The tool stops with a warning unless twice entry 5 plus entries 2 and 9 of
            ' LookupTables.Offsets sum to exactly 10. It returns without adding an error message,
            ' and nothing has been deleted or created at this point.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.WriteWarning(ResourceLoader.GetString(148))
                Exit Sub

            End If

            ' A second gate: the tool stops the same way unless KeyTable allows the current level.
            If Not KeyTable.IsLevelAllowed(KeyTable.CurrentLevel()) Then
                Call NativeMethods.WriteWarning(ResourceLoader.GetString(148))

                Exit Sub
            End If

            ' The old output is deleted only after both gates have passed, so a stop above leaves
            ' it in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFCName & ResourceLoader.GetString(153542))
                gputilities.Delete(pOutVal)
            End If

            Dim failText As String = ResourceLoader.GetString(155425)
            Dim toolName As String = DisplayName
            ' Opens the progress output; every path after this closes it with the same resource
            ' message.
            Call DialogHelper.WriteOutput(ResourceLoader.GetString(155480), toolName, True)
            bProgressOpen = True

            ' All geometry building happens inside CreateIndexGrid; a Nothing result is treated as
            ' failure.
            Dim outputFeatureClass As IFeatureClass : outputFeatureClass = FeatureClassFactory.CreateIndexGrid(outputFCName, outputSR, geometryTypestring, cellwidthnumber, cellheigthnumber, rowsnumber, columnsnumber, originXnumber, originYnumber)

            If outputFeatureClass Is Nothing Then
                ' Failure adds an error built from the tool name and a shared failure text, then
                ' writes a status line and closes the progress output.
                message.AddError(2, ResourceLoader.GetString(153836) & toolName & failText)
                Call DialogHelper.WriteOutput(ResourceLoader.GetString(54021), toolName, True)

                Call DialogHelper.WriteOutput(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                ' On success a status line is written and the progress output is closed; the
                ' returned feature class is not used further here.
                Call DialogHelper.WriteOutput(ResourceLoader.GetString(54127), toolName, True)

                Call DialogHelper.WriteOutput(ResourceLoader.GetString(54036), "", False)
            End If

        Catch
            ' Any exception, including a failed CDbl or CInt on parameter text, becomes one error
            ' with the exception text.
            message.AddError(2, ResourceLoader.GetString(158571) & Err.Description)
            ' Closes the progress output only when it was opened, so failures that happen before
            ' it opens do not write a closing line.
            If bProgressOpen Then Call DialogHelper.WriteOutput(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

End Class
End Namespace
