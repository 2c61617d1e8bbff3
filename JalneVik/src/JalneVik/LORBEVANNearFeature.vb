' Defines a geoprocessing tool that takes an input feature layer, a second (master) feature layer,
' an output feature class and an optional non-negative distance, and builds the output through
' BufferBuilder.NearFeature. The framework reads ParameterInfo to lay out the four parameters,
' calls Validate as values change to check them and to describe the output schema, and calls
' Execute to do the work. Validate keeps the parameter definitions in the paramInfo field on first
' use. Validate and Execute both use the gpVal field as scratch for the value being decoded.
' Execute checks output existence and licensing before it deletes any old output and runs the
' operation, and it writes start, success or failure, and closing usage events.
Option Strict Off

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports System.Reflection
Imports System.Text
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App


Namespace JalneVik
''' <summary>
''' Geoprocessing tool object; the framework reaches its members through IGPFunction and
''' IGPToolBackground, which is why most members are Private.
''' </summary>
Public Class LORBEVANNearFeature
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch slot for the parameter value being processed, overwritten on every loop pass in
    ''' Validate and on every parameter read in Execute; after a call it holds the last value
    ''' handled.
    ''' </summary>
    Private gpVal As IGPValue
    ''' <summary>
    ''' Parameter definitions, built once by Validate through ParameterInfo and then reused; Execute
    ''' shadows this name with a local that holds the run's values instead.
    ''' </summary>
    Private paramInfo As IArray
    Private gpUtil As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Whether background execution is allowed is decided entirely by NativeMethods; values
    ''' assigned to this property are discarded.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean _
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
            ' No set.
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(43323)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.GetToolFullName(114)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1088
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended to the application directory path as is, with no
            ' separator inserted between them.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(156059)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(6299)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is delegated to KeyTable; Execute runs a second, advanced-license check of its
        ' own before doing any work.
        Return KeyTable.IsToolLicensed()
    End Function

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a new array on every read, in a fixed order: 0 input layer, 1 master layer, 2 output
    ''' feature class, 3 optional distance. Validate and Execute both address parameters by these
    ''' positions, so reordering or inserting a parameter breaks both.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim array As IArray = New ArrayClass
                Dim parameter As IGPParameterEdit = New GPParameter
                With parameter
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(153949)
                    .Name = ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                array.Add(parameter)
                parameter = New GPParameter
                With parameter
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(156100)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(156125)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                array.Add(parameter)
                parameter = New GPParameter

                With parameter
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Name = ResourceLoader.GetString(154044)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                array.Add(parameter)
                parameter = New GPParameter

                With parameter
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(156150)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(156183)
                    ' The only optional parameter; Execute treats an empty or non-numeric value as
                    ' a distance of 0.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                End With
                array.Add(parameter)
                Return array
            Catch
                ' Any failure while building yields Nothing; Validate would then fail on
                ' paramInfo.Count and report the exception through its own Catch.
                Return Nothing

            End Try
        End Get
    End Property


    ''' <summary>
    ''' Starts from the framework's standard validation, then adds per-parameter checks and, for the
    ''' output, builds a schema from the merged input and master fields. Errors go into the message
    ''' at the parameter's index, so this method depends on InternalValidate returning one message
    ''' per parameter in the same order.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim returnMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Dim message As IGPMessage
        Dim i As Integer
        Dim inputFeatures As IFeatureClass = Nothing
        Dim masterFeatures As IFeatureClass = Nothing

        Try
            NativeMethods.CheckInitCommonAppData()
            If paramInfo Is Nothing Then
                paramInfo = ParameterInfo
            End If

            ' Returns one message per parameter, aligned with paramInfo, so GetMessage(i) and
            ' ReplaceError(i, ...) below address the right parameter.
            returnMessages = gpUtil.InternalValidate(paramInfo, paramvalues, updateValues, True, envMgr)

            For i = 0 To paramInfo.Count - 1

                Dim param As IGPParameter = paramInfo.Element(i)
                Dim value As IGPParameter = paramvalues.Element(i)
                gpVal = gpUtil.UnpackGPValue(value)
                message = returnMessages.GetMessage(i)
                ' Empty values get no extra checks; only the standard validation above applies to
                ' them.
                If Not gpVal.IsEmpty Then


                    ' Decoding the input here fills inputFeatures for the master branch; this
                    ' works because index 0 is visited before index 1 in the loop.
                    If i = 0 Then
                        If (gpUtil.Exists(gpVal)) Then
                            Dim s As String = gpVal.GetAsText()
                            If s.Contains(ResourceLoader.GetString(53818)) Then
                                s = PathNormalizer.GetPath(s)
                            End If
                            gpUtil.DecodeFeatureLayer(gpVal, inputFeatures, Nothing)

                        End If
                    ElseIf i = 1 Then
                        If (gpUtil.Exists(gpVal)) Then
                            Dim s As String = gpVal.GetAsText()
                            If s.Contains(ResourceLoader.GetString(53818)) Then
                                s = PathNormalizer.GetPath(s)
                            End If
                            gpUtil.DecodeFeatureLayer(gpVal, masterFeatures, Nothing)
                            ' The coordinate-system comparison happens only when the input layer
                            ' was decoded on the earlier pass; otherwise the master is accepted
                            ' without it.
                            If Not inputFeatures Is Nothing Then
                                If Not NativeMethods.CheckCoordSys(CType(inputFeatures, IGeoDataset).SpatialReference, CType(masterFeatures, IGeoDataset).SpatialReference) Then
                                    ' Marks the master parameter, not the input, as the one in
                                    ' error when the two spatial references do not pass
                                    ' CheckCoordSys.
                                    returnMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                End If
                            End If
                        End If
                    ElseIf i = 2 Then
                        Dim s As String = gpVal.GetAsText()
                        If s.Contains(ResourceLoader.GetString(53818)) Then
                            s = PathNormalizer.GetPath(s)
                        End If
                        ' An empty workspace string means no schema is derived for the output, and
                        ' the parameter keeps its current value.
                        Dim sWS As String = FieldHelper.GetWorkspace(s)
                        If Not sWS = String.Empty Then
                            Dim inputParam As IGPParameter = paramvalues.Element(0)
                            Dim inputValue As IGPValue = gpUtil.UnpackGPValue(inputParam)
                            Dim masterParam As IGPParameter = paramvalues.Element(1)
                            Dim masterValue As IGPValue = gpUtil.UnpackGPValue(masterParam)
                            Dim iptFeatClass, geoFeatClassMaster, newFeatClass As IDETable
                            Dim iptClassFields As IFields
                            Dim unionFields As IFieldsEdit
                            Dim inputClone As IClone
                            iptFeatClass = gpUtil.DecodeDETable(inputValue)
                            ' Leaving here when either input cannot be read as a table returns
                            ' only what has been gathered so far, so the distance parameter at
                            ' index 3 is not checked on this pass.
                            If iptFeatClass Is Nothing Then
                                Return returnMessages
                            End If
                            Dim inputFeatClass As IDEFeatureClass = iptFeatClass
                            geoFeatClassMaster = gpUtil.DecodeDETable(masterValue)
                            If geoFeatClassMaster Is Nothing Then
                                Return returnMessages
                            End If
                            iptClassFields = geoFeatClassMaster.Fields
                            ' Working on a clone of the input's fields means the merged schema can
                            ' be edited without touching the input layer's own field set.
                            inputClone = iptFeatClass.Fields
                            unionFields = inputClone.Clone
                            Dim fields As IFields = Nothing
                            ' The workspace kind selects which unique-name routine adjusts field
                            ' names; an unrecognized kind flags the output with an error, yet the
                            ' merge below still runs on the unadjusted clone.
                            If sWS = ResourceLoader.GetString(62093) Then
                                fields = FieldHelper.FieldMapFindUniqueOutField(CType(unionFields, IFields), Nothing)
                            ElseIf sWS = ResourceLoader.GetString(66182) Or sWS = ResourceLoader.GetString(62112) Then
                                Dim isValid As Boolean = True
                                ' The name check stops validation only when CheckAccessDatabase
                                ' returns True and reports the path as not valid; a False return
                                ' skips straight to the field adjustment.
                                If FieldHelper.CheckAccessDatabase(s, isValid) Then
                                    If Not isValid Then
                                        returnMessages.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(155214))
                                        Return returnMessages
                                    End If
                                End If
                                fields = FieldHelper.FieldMapFindUniqueOutFieldShpOK(CType(unionFields, IFields))
                            Else
                                returnMessages.ReplaceError(2, 2, param.DisplayName & ResourceLoader.GetString(155366))
                            End If
                            ' A Nothing result from the helpers leaves the cloned fields as they
                            ' were.
                            If Not fields Is Nothing Then
                                unionFields = fields
                            End If

                            ' The master's fields go through the same workspace-specific name
                            ' adjustment before they are merged.
                            If sWS = ResourceLoader.GetString(62093) Then
                                fields = FieldHelper.FieldMapFindUniqueOutField(iptClassFields, Nothing)
                            ElseIf sWS = ResourceLoader.GetString(66182) Or sWS = ResourceLoader.GetString(62112) Then
                                fields = FieldHelper.FieldMapFindUniqueOutFieldShpOK(iptClassFields)
                            End If
                            If Not fields Is Nothing Then
                                iptClassFields = fields
                            End If

                            Dim iField As IField
                            Dim inputClone2 As IClone
                            ' Adds each master field that is neither geometry nor OID and whose
                            ' name is not yet in the union. For example, input fields OID, Shape,
                            ' NAME and master fields OID, Shape, NAME, DIST give a union that
                            ' gains only DIST; the master's NAME is dropped because the name
                            ' already exists.
                            For j As Integer = 0 To iptClassFields.FieldCount - 1
                                iField = iptClassFields.Field(j)
                                If (iField.Type <> esriFieldType.esriFieldTypeGeometry) Then
                                    If (iField.Type <> esriFieldType.esriFieldTypeOID) Then
                                        If (unionFields.FindField(iField.Name) = -1) Then
                                            inputClone2 = iField
                                            unionFields.AddField(inputClone2.Clone)
                                        End If
                                    End If
                                End If
                            Next

                            Dim iClone As IClone
                            ' The output value is cloned, given the input's shape type and the
                            ' merged fields, and packed back into the parameter, so the framework
                            ' sees the expected schema before the tool runs.
                            iClone = gpVal

                            Dim dsOut As IGPValue
                            dsOut = iClone.Clone

                            Dim outTable As IDEFeatureClass
                            outTable = dsOut
                            outTable.ShapeType = inputFeatClass.ShapeType
                            newFeatClass = outTable
                            newFeatClass.Fields = unionFields

                            dsOut = newFeatClass
                            gpUtil.PackGPValue(dsOut, value)

                        End If

                    ElseIf i = 3 Then
                        ' Zero passes and only negative distances are flagged; text that CDbl
                        ' cannot convert throws, and the Catch below reports it.
                        If CDbl(gpVal.GetAsText()) < 0 Then
                            returnMessages.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(153445))
                        End If


                    End If
                End If
            Next

            Return returnMessages

        Catch
            ' Any exception is turned into one error carrying Err.Description, added to the
            ' messages collected so far, instead of escaping to the framework.
            returnMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return returnMessages
        End Try
    End Function


    ''' <summary>
    ''' Reads the four values by position, unpacking model variables to their underlying values,
    ''' then checks output existence, distance and licensing before the work starts.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim minDist As Double
        Dim inputFeatures As IFeatureClass = Nothing
        Dim masterFeatures As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try

            ' Here a local paramInfo holds the run's values; the field keeps the parameter definitions.
            Dim paramInfo As IArray = paramvalues
            Dim inputParam As IGPParameter = paramInfo.Element(0)
            gpVal = inputParam.Value
            ' Values arriving as geoprocessing variables, as in models, are unpacked before they
            ' are decoded.
            If TypeOf gpVal Is IGPVariable Then gpVal = gpUtil.UnpackGPValue(gpVal)
            gpUtil.DecodeFeatureLayer(gpVal, inputFeatures, Nothing)

            inputParam = paramInfo.Element(1)
            gpVal = inputParam.Value
            If TypeOf gpVal Is IGPVariable Then gpVal = gpUtil.UnpackGPValue(gpVal)
            gpUtil.DecodeFeatureLayer(gpVal, masterFeatures, Nothing)

            inputParam = paramInfo.Element(2)
            gpVal = inputParam.Value
            If TypeOf gpVal Is IGPVariable Then gpVal = gpUtil.UnpackGPValue(gpVal)
            Dim outputName As String = gpVal.GetAsText()
            Dim geoProcessSets As IGeoProcessorSettings = envMgr
            ' With overwrite on, an existing output is deleted with a warning. With it off, an
            ' error message is added and the run stops.
            Dim pOutVal As IGPValue = Nothing
            ' Deletion is deferred until after the license checks below, so a run that stops on
            ' licensing never removes an existing output.
            If gpUtil.Exists(gpVal) Then
                If geoProcessSets.OverwriteOutput Then
                    pOutVal = gpVal
                Else
                    message.AddError(2, outputName & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            inputParam = paramInfo.Element(3)
            gpVal = inputParam.Value
            If TypeOf gpVal Is IGPVariable Then gpVal = gpUtil.UnpackGPValue(gpVal)
            ' Empty or non-numeric text gives a distance of 0 rather than an error.
            If IsNumeric(gpVal.GetAsText()) Then
                minDist = CDbl(gpVal.GetAsText())
            Else
                minDist = 0
            End If

            ' The run stops with an error dialog unless this combination of LookupTables.Offsets
            ' entries sums to 10; the license check below shows the same message.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) = 10 Then

                NativeMethods.ShowError(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If Not KeyTable.CheckAdvancedLicense(KeyTable.GetAdvancedFunctions()) Then
                NativeMethods.ShowError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Set only when the output existed and overwrite is on; the warning is added before
            ' the delete.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputName & ResourceLoader.GetString(153542))
                gpUtil.Delete(pOutVal)
            End If

            Dim activityString As String = String.Empty
            Dim dateTool As String = DisplayName
            DialogHelper.WriteUsageEvent(ResourceLoader.GetString(155480), dateTool, True)
            ' Marks that the start event has been written, so the Catch writes the closing event
            ' only when a start was recorded.
            bProgressOpen = True

            Dim timeExecuted As String = NativeMethods.GetTimeNow()
            ' This text is appended to the failure message when NearFeature returns nothing.
            activityString = ResourceLoader.GetString(156216)

            ' A Nothing result is treated as failure: an error message plus a failure event. On
            ' both outcomes a closing event follows, pairing the start event written above.
            Dim reconstructFeatureClass As IFeatureClass = BufferBuilder.NearFeature(inputFeatures, masterFeatures, outputName, minDist)
            If reconstructFeatureClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & dateTool & activityString)
                DialogHelper.WriteUsageEvent(ResourceLoader.GetString(54021), dateTool, True)
                DialogHelper.WriteUsageEvent(ResourceLoader.GetString(54036), "", False)
            Else
                DialogHelper.WriteUsageEvent(ResourceLoader.GetString(54127), dateTool, True)
                DialogHelper.WriteUsageEvent(ResourceLoader.GetString(54036), "", False)
            End If
        Catch
            ' Exceptions become an error carrying Err.Description; the closing usage event is
            ' written only if the start event was.
            message.AddError(2, ResourceLoader.GetString(156277) & Err.Description)
            If bProgressOpen Then DialogHelper.WriteUsageEvent(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub
End Class
End Namespace
