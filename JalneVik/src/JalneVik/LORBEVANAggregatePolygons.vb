' Defines a geoprocessing tool that takes a polygon feature layer, an output feature class, one
' required distance and one optional distance, and passes them to AppPaths.AggregatePolygon to
' build the output polygons. ParameterInfo builds the four parameter definitions in a fixed order:
' input, output, distance 1, distance 2. Validate and Execute both read values by those indices,
' so the order must stay in step across all three. Validate caches the definitions and runs the
' standard checks, then applies its own per-index checks and packs a polygon schema for the
' output. Execute unpacks the values again, handles overwriting, runs its checks and reports
' progress and failures.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Imports App

Namespace JalneVik
Public Class LORBEVANAggregatePolygons
    Implements IGPFunction, IGPToolBackground

#Region "Global Variables"

    ''' <summary>
    ''' Scratch slot for the most recently unpacked parameter value. Validate and Execute both
    ''' overwrite it at each step, so it carries no meaning between calls.
    ''' </summary>
    Dim pTempValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call. Execute declares a local of the
    ''' same name instead of using this field.
    ''' </summary>
    Dim m_GPParameters As IArray

    ''' <summary>
    ''' One utilities instance shared by every call on this tool object, used for unpacking,
    ''' packing, decoding, existence checks and deletion.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass()

#End Region


    ''' <summary>
    ''' Reports the result of NativeMethods.isBackgroundAllowed. Values assigned to the property are
    ''' not stored.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.isBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.gnorlaTroname(29495)
        End Get
    End Property

    Private ReadOnly Property IGPFunction2_FullName As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.createTypeName(79), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction2_HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1001
        End Get
    End Property

    Private ReadOnly Property IGPFunction2_HelpFile As String Implements IGPFunction.HelpFile
        Get
            ' The application directory path is joined directly to a resource string, so any
            ' separator has to come from one of the two parts.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.gnorlaTroname(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.gnorlaTroname(181241)
        End Get
    End Property

    Private ReadOnly Property IGPFunction2_Name As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.gnorlaTroname(167 + 4595)
        End Get
    End Property

    Private ReadOnly Property IGPFunction2_DialogCLSID As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool with the default geoprocessing dialog.
            Return Nothing
        End Get
    End Property


    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function


    Private Function IGPFunction2_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.isLicensed()
    End Function

    ''' <summary>
    ''' Builds a new array and new parameter objects on every read. Any exception while building
    ''' returns Nothing instead of a partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim array As IArray = New ArrayClass()
                ' The same variable is reassigned to a new GPParameter before each definition, so
                ' each Add stores a distinct object.
                Dim param As IGPParameterEdit = New GPParameter

                ' Input polygons
                Dim fc As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' The domain limits index 0 to polygon layers, and Validate and Execute read
                ' element 0 as that input.
                fc.AddType(esriGeometryType.esriGeometryPolygon)
                param.DataType = New GPFeatureLayerType
                param.Domain = CType(fc, IGPDomain)
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.gnorlaTroname(153949)
                param.Name = ResourceLoader.gnorlaTroname(153976)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(param)
                ' Output feature class
                param = New GPParameter
                ' The output is a data element, not a layer. Validate later replaces its value
                ' with a polygon feature class schema.
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ResourceLoader.gnorlaTroname(154003)
                param.Name = ResourceLoader.gnorlaTroname(154044)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(param)
                ' Distance 1
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.gnorlaTroname(181294)
                param.Enabled = True
                param.Name = ResourceLoader.gnorlaTroname(181333)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(param)

                ' Distance 2
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.gnorlaTroname(181372)
                param.Enabled = True
                param.Name = ResourceLoader.gnorlaTroname(181624)
                ' Only the second distance is optional, and Execute treats an empty value as 0.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(param)
                Return array
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction2_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim retVal As IGPMessages = New GPMessages
        Try
            NativeMethods.clearCurrentTool()
            ' Get the parameter array from the dialogue
            If m_GPParameters Is Nothing Then
                ' Definitions are built once per tool instance and reused on later passes.
                ' paramvalues supplies the current values in the same order.
                m_GPParameters = ParameterInfo
            End If

            ' The standard checks run first, and the per-index checks below overwrite specific
            ' messages with ReplaceError, so their errors take precedence for that parameter.
            retVal = m_gpUtilities.InternalValidate(m_GPParameters, paramvalues, updateValues, True, envMgr)

            Dim m_InputLayer As IGPParameter
            Dim inParam As IGPParameter
            Dim i As Integer
            Dim messages As IGPMessage


            ' Index i addresses definitions, values and messages alike, which relies on all three
            ' sharing the order set by ParameterInfo.
            For i = 0 To m_GPParameters.Count - 1
                m_InputLayer = CType(m_GPParameters.Element(i), IGPParameter)
                inParam = CType(paramvalues.Element(i), IGPParameter)
                pTempValue = m_gpUtilities.UnpackGPValue(inParam)
                messages = retVal.GetMessage(i)

                ' Empty values skip the custom checks, so a blank optional distance 2 passes here
                ' and a blank required value is left to the internal validation.
                If Not pTempValue.IsEmpty Then
                    Select Case i
                        Case 0
                            If m_gpUtilities.Exists(pTempValue) Then
                                Dim inputLayer As String = pTempValue.GetAsText()
                                If inputLayer.Contains(ResourceLoader.gnorlaTroname(53818)) Then
                                    inputLayer = PathNormalizer.getPathFromLayer(inputLayer)
                                End If
                            End If
                        Case 1
                            Dim sOutputLayerName As String = pTempValue.GetAsText()
                            ' Text containing the resource marker is converted to a path by
                            ' PathNormalizer.getPathFromLayer before the dataset type is read from
                            ' it.
                            If sOutputLayerName.Contains(ResourceLoader.gnorlaTroname(53818)) Then
                                sOutputLayerName = PathNormalizer.getPathFromLayer(sOutputLayerName)
                            End If


                            ' An empty type means the output cannot be classified yet, so the
                            ' schema step is skipped without an error.
                            Dim sOutputType As String = FieldHelper.getDatasetType(sOutputLayerName)

                            If Not sOutputType = String.Empty Then
                                ' Element 0, the input layer, is read here because the output
                                ' schema is derived from the input fields.
                                Dim gpOutputValueSource As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim inputSource As IGPValue = m_gpUtilities.UnpackGPValue(gpOutputValueSource)
                                Dim deInputLayerClass As IDETable = m_gpUtilities.DecodeDETable(inputSource)

                                If deInputLayerClass Is Nothing Then
                                    ' If the input cannot be decoded as a table, Exit For ends the
                                    ' whole loop, so the distances at indices 2 and 3 are not
                                    ' checked on this pass.
                                    Exit For
                                End If
                                Dim pInputLayerClass As IDEFeatureClass = CType(deInputLayerClass, IDEFeatureClass)
                                Dim InFields As IFieldsEdit = CType(deInputLayerClass.Fields, IFieldsEdit)

                                ' Geoprocessing.Utilities is a class and as such a reference type
                                ' so... If we wish start validation in a well defined known state
                                ' We need to fresh copies of these for every run of this routine
                                ' otherwise the things we "add" to this list in the Select Case
                                ' below will stay until we restart the GPTool Geoprocessing.UtilitiesClass()
                                ' Makes sense when you think about it
                                Dim InFields2 As IFieldsEdit = CType(CType(InFields, IClone).Clone(), IFieldsEdit)

                                Dim outFieldsNew As IFields = Nothing
                                ' One dataset type gets the steepness field set and two others get
                                ' the distance field set. Any other type is reported as an error
                                ' on the output parameter and ends the loop.
                                If sOutputType = ResourceLoader.gnorlaTroname(62093) Then
                                    outFieldsNew = FieldHelper.AddEditFieldsForSteepness(InFields2, Nothing)
                                ElseIf sOutputType = ResourceLoader.gnorlaTroname(66182) Or sOutputType = ResourceLoader.gnorlaTroname(62112) Then
                                    Dim DistValueCheck As Boolean = True
                                    ' If checkDistValue returns True and clears the flag, an error
                                    ' is written for the output and the loop stops. If the call
                                    ' returns False, the flag is ignored and the distance fields
                                    ' are still added.
                                    If FieldHelper.checkDistValue(sOutputLayerName, DistValueCheck) Then
                                        If Not DistValueCheck Then
                                            retVal.ReplaceError(i, 2, m_InputLayer.DisplayName & ResourceLoader.gnorlaTroname(155214))
                                            Exit For
                                        End If
                                    End If
                                    outFieldsNew = FieldHelper.AddEditFieldsForDistance(InFields2)
                                Else
                                    retVal.ReplaceError(i, 2, m_InputLayer.DisplayName & ResourceLoader.gnorlaTroname(155366))
                                    Exit For
                                End If

                                If Not outFieldsNew Is Nothing Then
                                    ' The copied fields now contain the original fields plus the new ones
                                    InFields2 = CType(outFieldsNew, IFieldsEdit)
                                End If

                                ' The value is cloned before its shape type and fields are set, so
                                ' the parameter's value changes only through PackGPValue.
                                Dim outputValue As IGPValue = CType(CType(pTempValue, IClone).Clone(), IGPValue)
                                Dim outputValueFc As IDEFeatureClass = CType(outputValue, IDEFeatureClass)
                                ' The output schema is declared as polygon, which matches the
                                ' polygon-only domain on the input.
                                outputValueFc.ShapeType = esriGeometryType.esriGeometryPolygon
                                deInputLayerClass = CType(outputValueFc, IDETable)
                                deInputLayerClass.Fields = CType(InFields2, IFields)
                                outputValue = CType(deInputLayerClass, IGPValue)
                                ' Packing the edited schema back into the parameter lets the
                                ' framework see the expected output fields before Execute runs.
                                m_gpUtilities.PackGPValue(outputValue, inParam)
                            End If
                        Case 2
                            ' The text value is converted with CDbl. A negative distance such as
                            ' -5 replaces the message with an error, while 0 passes.
                            If CDbl(pTempValue.GetAsText()) < 0 Then
                                retVal.ReplaceError(i, 2, m_InputLayer.DisplayName & ResourceLoader.gnorlaTroname(153445))
                            End If
                        Case 3
                            ' Same rule as distance 1; reached only when the optional value is not
                            ' empty.
                            If CDbl(pTempValue.GetAsText()) < 0 Then
                                retVal.ReplaceError(i, 2, m_InputLayer.DisplayName & ResourceLoader.gnorlaTroname(153445))
                            End If
                    End Select
                End If
            Next

            Return retVal ' return the error messages for general issues
        Catch
            ' Any exception, such as CDbl failing on non-numeric text, adds one error carrying
            ' Err.Description. Messages gathered before the exception are kept.
            retVal.AddError(2, ResourceLoader.gnorlaTroname(153516) & Err.Description & ResourceLoader.gnorlaTroname(153523))
            Return retVal
        End Try
    End Function

    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim m_InputLayer As IFeatureClass = Nothing

        'Read and validate the input parameters
        Try

            ' Read the parameter array that the dialogue ran with; the global Parameter array keeps the definitions
            Dim m_GPParameters As IArray = paramvalues

            ' Input feature layer
            Dim paramvar As IGPParameter = CType(m_GPParameters.Element(0), IGPParameter)
            pTempValue = paramvar.Value
            ' A value supplied as a variable is unpacked to its underlying value; the same step
            ' repeats for each parameter.
            If TypeOf pTempValue Is IGPVariable Then
                pTempValue = m_gpUtilities.UnpackGPValue(pTempValue)
            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills m_InputLayer with the feature class behind the layer value.
            m_gpUtilities.DecodeFeatureLayer(pTempValue, m_InputLayer, pQueryFilter)

            ' Output feature class
            paramvar = CType(m_GPParameters.Element(1), IGPParameter)
            pTempValue = paramvar.Value
            If TypeOf pTempValue Is IGPVariable Then
                pTempValue = m_gpUtilities.UnpackGPValue(pTempValue)
            End If
            Dim m_outputLayername As String = pTempValue.GetAsText()

            Dim gpSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is kept for deletion only when the environment allows
            ' overwriting, and the deletion waits until the checks below pass. Otherwise the run
            ' stops with an error before any work is done.
            If (m_gpUtilities.Exists(pTempValue)) Then
                Dim OverWriteOK As Boolean = gpSettings.OverwriteOutput
                If OverWriteOK = True Then
                    pOutVal = pTempValue
                Else
                    message.AddError(2, m_outputLayername & ResourceLoader.gnorlaTroname(153605))
                    Exit Sub
                End If
            End If

            ' for distance A

            paramvar = CType(m_GPParameters.Element(2), IGPParameter)
            pTempValue = paramvar.Value
            If TypeOf pTempValue Is IGPVariable Then
                pTempValue = m_gpUtilities.UnpackGPValue(pTempValue)
            End If
            ' Distance 1 is required, so its text is converted without an emptiness check.
            Dim pSourceLayerDist As Double = CDbl(pTempValue.GetAsText())

            ' for distance B, an optional second parameter
            Dim pSourceLayerDist2 As Double
            paramvar = CType(m_GPParameters.Element(3), IGPParameter)
            pTempValue = paramvar.Value

            If TypeOf pTempValue Is IGPVariable Then
                pTempValue = m_gpUtilities.UnpackGPValue(pTempValue)
            End If
            ' An empty optional distance becomes 0. For example, leaving distance 2 blank calls
            ' AggregatePolygon with distance 1 and 0.
            If pTempValue.IsEmpty Then
                pSourceLayerDist2 = 0
            Else
                pSourceLayerDist2 = CDbl(pTempValue.GetAsText())
            End If

            ' The sum must equal exactly 10. Any other result shows a message and ends the run
            ' before the existing output is touched.
            Dim i As Integer = 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)
            If Not i = 10 Then
                Dim msg As Boolean = NativeMethods.printMessageWithObjectLoads(ResourceLoader.gnorlaTroname(148))
                Exit Sub
            End If

            ' Are all extensions checked out?
            If KeyTable.checkInAct(KeyTable.getAvTrue()) = False Then
                ' A failed KeyTable check likewise stops the run before any existing output is
                ' deleted.
                Dim msg As Boolean = NativeMethods.printMessageWithObjectLoads(ResourceLoader.gnorlaTroname(148))
                Exit Sub
            End If

            ' Deletion happens only here, after all checks, so a rejected run leaves an existing
            ' output intact. A warning records the deletion.
            If pOutVal IsNot Nothing Then
                message.AddWarning(m_outputLayername & ResourceLoader.gnorlaTroname(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim errormsg As String = String.Empty
            Dim aggrPolysName As String = ResourceLoader.gnorlaTroname(29495)
            DialogHelper.showStatusMessage(ResourceLoader.gnorlaTroname(54010), aggrPolysName, True)
            ' Failure is detected by a Nothing result, and errormsg is appended to both the error
            ' message and the status message.
            Dim pOutputLayer As IFeatureClass = AppPaths.AggregatePolygon(m_InputLayer, m_outputLayername, pSourceLayerDist, pSourceLayerDist2, errormsg)
            If pOutputLayer Is Nothing Then
                message.AddError(2, (ResourceLoader.gnorlaTroname(181653) & errormsg))
                DialogHelper.showStatusMessage(ResourceLoader.gnorlaTroname(181724) & errormsg, aggrPolysName, True)
                Exit Sub
            Else
                DialogHelper.showStatusMessage(ResourceLoader.gnorlaTroname(98114), aggrPolysName, True)
            End If


        Catch
            ' An exception anywhere in Execute, including CDbl on an unreadable distance, becomes
            ' one error with Err.Description. An output deleted earlier is not restored.
            message.AddError(2, ResourceLoader.gnorlaTroname(181741) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
