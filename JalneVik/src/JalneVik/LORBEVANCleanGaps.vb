' Defines a geoprocessing tool that takes a polygon feature layer and writes a new feature class,
' with an optional flag and an optional numeric threshold. ParameterInfo fixes the four parameters
' in index order 0 to 3, and both Validate and Execute address them by those indices. Validate
' runs each time the dialog changes. It fills in the threshold from the input's cell size when the
' user has not set it, derives the output's field schema, and range-checks the threshold against
' that cell size. Execute rereads the values, checks overwrite and licensing, and then hands the
' layer to one of two processing routines chosen by the flag.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports App

Namespace JalneVik
    Public Class LORBEVANCleanGaps
        Implements IGPFunction, IGPToolBackground

        ''' <summary>
        ''' Scratch holder for the unpacked value of whichever parameter is being handled. Validate
        ''' and Execute both overwrite it, so it carries no meaningful state between calls.
        ''' </summary>
        Private gpParam As IGPValue
        ''' <summary>
        ''' Filled from ParameterInfo on the first Validate. Execute reads the run's values from a
        ''' local array.
        ''' </summary>
        Private paramvalue As IArray
        ''' <summary>
        ''' Shared utility object that validates, unpacks, packs, decodes and deletes geoprocessing
        ''' values in both Validate and Execute.
        ''' </summary>
        Private gp As GPUtilities = New GPUtilitiesClass

        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                ' The answer comes from NativeMethods each time it is queried. The setter ignores
                ' assignments, so callers cannot change it.
                Return NativeMethods.RunningInBackground()
            End Get
            Set(ByVal Value As Boolean)
                ' do nothing you cannot set it
            End Set
        End Property

        Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return ResourceLoader.GetString(19991)
            End Get
        End Property

        Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                Return CType(NameFactory.GetName(46), IName)
            End Get
        End Property

        Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 1012
            End Get
        End Property

        Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property

        Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(182040)
            End Get
        End Property

        Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return ResourceLoader.GetString(3528)
            End Get
        End Property

        Private ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the framework to show its standard tool dialog.
                Return Nothing
            End Get
        End Property

        Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            ' No custom renderer, so parameters draw with the framework's default.
            Return Nothing
        End Function

        Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' Licensing is decided entirely by KeyTable, and the framework consults this before
            ' running the tool.
            Return KeyTable.IsLicensed()
        End Function

        Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                ' Builds the four parameters in the fixed order that Validate and Execute rely on:
                ' 0 is the input polygon layer, 1 the output feature class, 2 an optional Boolean
                ' and 3 an optional double. Reordering them here means changing every Element
                ' index in the other methods.
                Try
                    Dim array As IArray = New ArrayClass()
                    Dim parameter As IGPParameterEdit = New GPParameterClass()
                    Dim fcDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                    ' Restricting the domain to polygon geometry makes the framework reject point
                    ' or line layers for parameter 0.
                    fcDomain.AddType(esriGeometryType.esriGeometryPolygon)

                    parameter.DataType = New GPFeatureLayerTypeClass
                    parameter.Domain = fcDomain
                    parameter.Value = New GPFeatureLayerClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = ResourceLoader.GetString(153949)
                    parameter.Name = ResourceLoader.GetString(153976)
                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    array.Add(parameter)
                    '1
                    parameter = New GPParameterClass
                    parameter.DataType = New DEFeatureClassTypeClass
                    parameter.Value = New DEFeatureClassClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    parameter.DisplayName = ResourceLoader.GetString(154003)
                    parameter.Name = ResourceLoader.GetString(154044)
                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    array.Add(parameter)
                    '2
                    parameter = New GPParameterClass
                    parameter.DataType = New GPBooleanTypeClass
                    parameter.Value = New GPBooleanClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = ResourceLoader.GetString(182077)
                    parameter.Enabled = True
                    parameter.Name = ResourceLoader.GetString(182120)
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    array.Add(parameter)
                    '3
                    parameter = New GPParameterClass
                    parameter.DataType = New GPDoubleTypeClass
                    parameter.Value = New GPDoubleClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = ResourceLoader.GetString(175764)
                    parameter.Enabled = True
                    parameter.Name = ResourceLoader.GetString(175795)
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    array.Add(parameter)
                    '4
                    Return array

                Catch ex As Exception
                    ' On any failure the property yields Nothing. Validate would then keep its
                    ' cached array as Nothing, fail inside its loop and report the problem through
                    ' its own catch, then try again on the next call.
                    Return Nothing
                End Try
            End Get
        End Property


        Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim cellsize As Double
            Dim originalLayerFC As IFeatureClass = Nothing
            Dim gpMessage As IGPMessage
            Dim messages As IGPMessages = New GPMessagesClass
            Dim gpParameter As IGPParameter
            Dim paramvar As IGPParameter
            Dim vOutputFC As IFeatureClass = Nothing

            Try
                NativeMethods.InitializeTool()

                ' The parameter definitions are cached once, and later calls reuse the same array.
                If paramvalue Is Nothing Then
                    paramvalue = ParameterInfo
                End If

                ' Framework validation runs first, so the custom checks below only replace or add
                ' to the messages it produced for each index.
                messages = gp.InternalValidate(paramvalue, paramvalues, updateValues, True, envMgr)

                ' paramvalue holds the definitions (used for display names) and paramvalues holds
                ' the user's current entries; both share the same index order.
                For i As Integer = 0 To paramvalue.Count - 1
                    gpParameter = paramvalue.Element(i)
                    paramvar = paramvalues.Element(i)

                    gpParam = gp.UnpackGPValue(paramvar)
                    gpMessage = messages.GetMessage(i)

                    'Layer input
                    If Not gpParam.IsEmpty Then
                        ' Cell size is only computed here, when parameter 0 is filled and exists.
                        ' Otherwise it stays 0, and the cell-size-relative threshold warnings for
                        ' index 3 are skipped.
                        If i = 0 Then
                            If gp.Exists(gpParam) Then
                                Dim sparameter As String = gpParam.GetAsText()

                                If sparameter.Contains(ResourceLoader.GetString(53818)) Then
                                    sparameter = PathNormalizer.Normalize(sparameter)
                                End If

                                gp.DecodeFeatureLayer(gpParam, originalLayerFC, Nothing)

                                cellsize = NativeMethods.CellSize(originalLayerFC)

                                Dim pParamCellsize As IGPParameter = paramvalues.Element(3)
                                Dim pGPCellsize As IGPValue

                                ' The threshold is overwritten with the input's cell size only
                                ' when the user has not edited it, formatted with a resource
                                ' format string. Validation is then rerun so the messages reflect
                                ' the new value. A threshold typed by the user is never replaced.
                                If pParamCellsize.Altered = Not True Then
                                    pGPCellsize = gp.UnpackGPValue(pParamCellsize)
                                    Dim msgset As IGPMessage = pGPCellsize.SetAsText(cellsize.ToString(ResourceLoader.GetString(176148)))
                                    gp.PackGPValue(pGPCellsize, pParamCellsize)
                                    messages = gp.InternalValidate(paramvalue, paramvalues, updateValues, True, envMgr)
                                End If


                            End If
                        ElseIf i = 1 Then
                            Dim sparameter As String = gpParam.GetAsText()

                            If sparameter.Contains(ResourceLoader.GetString(53818)) Then
                                sparameter = PathNormalizer.Normalize(sparameter)
                            End If

                            ' An empty result from MethodIndexOf means no schema is derived, and
                            ' the output keeps whatever value it already has.
                            Dim optionindex As String = FieldHelper.MethodIndexOf(sparameter)

                            If Not optionindex = String.Empty Then
                                Dim pParamCellsize As IGPParameter = paramvalues.Element(0)
                                Dim pGPCellsize As IGPValue = gp.UnpackGPValue(pParamCellsize)
                                Dim outputfc As IGPValue
                                ' Reads the input layer's table description from parameter 0. If
                                ' it cannot be decoded, the remaining parameters are not checked
                                ' on this pass.
                                Dim pFC As IDETable = gp.DecodeDETable(pGPCellsize)
                                If pFC Is Nothing Then Exit For
                                Dim pFCC As IDEFeatureClass = pFC
                                Dim pFields As IFieldsEdit = pFC.Fields
                                Dim pClone As IClone = CType(pFields, IClone)
                                ' Working on a clone keeps the input's own field collection
                                ' unchanged while fields are dropped or added for the output.
                                Dim pFieldsnew As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)

                                Dim pEnumField As IFields = Nothing
                                ' Three option values are accepted, and any other value reports an
                                ' error on the output parameter and stops checking the rest. For
                                ' the second and third values, a field check that succeeds but
                                ' leaves SetOK False also ends with an error.
                                If optionindex = ResourceLoader.GetString(62093) Then
                                    pEnumField = FieldHelper.MethodLeastImportance(pFieldsnew, Nothing)
                                ElseIf optionindex = ResourceLoader.GetString(66182) Or optionindex = ResourceLoader.GetString(62112) Then
                                    Dim SetOK As Boolean = True
                                    Dim ISFieldOK As Boolean = FieldHelper.MethodInputField(sparameter, SetOK)
                                    If ISFieldOK = True Then
                                        If SetOK = Not True Then
                                            messages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    pEnumField = FieldHelper.MethodLength(pFieldsnew)
                                Else
                                    messages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For
                                End If

                                ' When the helper returns Nothing, the cloned fields are used
                                ' unchanged.
                                If pEnumField Is Nothing = Not True Then
                                    pFieldsnew = CType(pEnumField, IFieldsEdit)
                                End If


                                ' Both fields below are added only when missing, so repeated
                                ' Validate calls never duplicate them. The first is an integer
                                ' field, the second a string field.
                                Dim FindFieldImportance As Long = pFieldsnew.FindField(ResourceLoader.GetString(64580))
                                If FindFieldImportance = -1 Then
                                    Dim pFieldCollection As IFieldEdit = New FieldClass
                                    pFieldCollection.Name = ResourceLoader.GetString(64580)
                                    pFieldCollection.Type = esriFieldType.esriFieldTypeInteger
                                    pFieldsnew.AddField(pFieldCollection)
                                End If

                                Dim FindFieldLength As Long = pFieldsnew.FindField(ResourceLoader.GetString(102646))
                                If FindFieldLength = -1 Then
                                    Dim pFieldCollection As IFieldEdit = New FieldClass
                                    pFieldCollection.Name = ResourceLoader.GetString(102646)
                                    pFieldCollection.Type = esriFieldType.esriFieldTypeString
                                    pFieldsnew.AddField(pFieldCollection)
                                End If

                                ' The output value is cloned, given polygon shape type and the
                                ' derived fields, then packed back into the output parameter so
                                ' its value carries the predicted schema.
                                pClone = CType(gpParam, IClone)
                                outputfc = pClone.Clone


                                pFCC = outputfc
                                pFCC.ShapeType = esriGeometryType.esriGeometryPolygon
                                pFC = pFCC

                                pFC.Fields = pFieldsnew

                                outputfc = pFC

                                gp.PackGPValue(outputfc, paramvar)

                            End If

                        ElseIf i = 2 Then
                        ElseIf i = 3 Then
                            ' Threshold rules run in order: a negative value is an error, zero is
                            ' a warning, then three warnings relative to cell size, each skipped
                            ' when cell size is 0. The order matters. With cell size 2, a value of
                            ' 300000 exceeds 200000 and gets only the first warning, while 5000
                            ' exceeds 2000 and gets the last. With cell size 0.5, anything under
                            ' 0.005 gets the middle warning. Non-numeric text makes CDbl throw,
                            ' which the catch turns into an error.
                            If CDbl(gpParam.GetAsText) < 0 Then
                                messages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(153445))
                            ElseIf CDbl(gpParam.GetAsText) = 0 Then
                                messages.ReplaceWarning(i, ResourceLoader.GetString(176155))
                            ElseIf CDbl(gpParam.GetAsText) > (cellsize * 100000) And Not (cellsize = 0) Then
                                messages.ReplaceWarning(i, ResourceLoader.GetString(176282))
                            ElseIf CDbl(gpParam.GetAsText) < cellsize / 100 And Not (cellsize = 0) Then
                                messages.ReplaceWarning(i, ResourceLoader.GetString(176444))
                            ElseIf CDbl(gpParam.GetAsText) > (cellsize * 1000) And Not (cellsize = 0) Then
                                messages.ReplaceWarning(i, ResourceLoader.GetString(176602))
                            End If

                        End If
                    End If
                Next

                Return messages

            Catch ex As Exception
                ' Any exception becomes an error message instead of escaping to the framework.
                messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
                Return messages
            End Try

        End Function

        Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

            Dim gpBoolean As IGPBoolean

            Dim fcInline As IFeatureClass = Nothing
            Dim fcOutline As IFeatureClass = Nothing
            Dim paramInlineGP As IGPParameter
            Dim InlineName As String
            Dim gpGeoSettings As IGeoProcessorSettings
            Dim soutlineName As String

            Dim threshlength_do As Double
            Dim methodtype As String
            Dim changeset As Boolean

            Try
                ' This local array shadows the cached field of the same name, so Execute works
                ' only on the values passed for this run.
                Dim paramvalue As IArray = paramvalues

                paramInlineGP = paramvalue.Element(0)
                gpParam = paramInlineGP.Value
                ' Values from a model can arrive wrapped as variables, and unpacking gives the
                ' underlying value. The same step repeats for each parameter.
                If TypeOf gpParam Is IGPVariable Then gpParam = gp.UnpackGPValue(gpParam)
                gp.DecodeFeatureLayer(gpParam, fcInline, Nothing)

                paramInlineGP = paramvalue.Element(1)
                gpParam = paramInlineGP.Value
                If TypeOf gpParam Is IGPVariable Then gpParam = gp.UnpackGPValue(gpParam)
                InlineName = gpParam.GetAsText

                gpGeoSettings = envMgr

                Dim pOutVal As IGPValue = Nothing
                ' If the output already exists and overwrite is enabled, it is remembered for
                ' deletion later. Otherwise the run stops with an error before any processing.
                If gp.Exists(gpParam) Then
                    If gpGeoSettings.OverwriteOutput Then
                        pOutVal = gpParam
                    Else
                        message.AddError(2, InlineName & ResourceLoader.GetString(153605))
                        Exit Sub
                    End If
                End If

                paramInlineGP = paramvalue.Element(2)
                gpParam = paramInlineGP.Value
                If TypeOf gpParam Is IGPVariable Then gpParam = gp.UnpackGPValue(gpParam)
                gpBoolean = gpParam
                changeset = gpBoolean.Value

                paramInlineGP = paramvalue.Element(3)
                gpParam = paramInlineGP.Value
                If TypeOf gpParam Is IGPVariable Then gpParam = gp.UnpackGPValue(gpParam)

                ' When the optional threshold is empty or not numeric, the input's cell size is
                ' used instead, matching the default that Validate fills in.
                If IsNumeric(gpParam.GetAsText) Then
                    threshlength_do = CDbl(gpParam.GetAsText)
                Else
                    threshlength_do = NativeMethods.CellSize(fcInline)
                End If


                ' The run stops with a license message unless this sum of LookupTables.Offsets
                ' entries equals 10. It stops again below unless KeyTable reports a valid status
                ' for the version code.
                If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                    NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                If KeyTable.GetStatus(KeyTable.GetVersionCode()) = False Then
                    NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' An existing output is deleted only after both license checks pass, so a refused
                ' run leaves it in place.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(InlineName & ResourceLoader.GetString(153542))
                    gp.Delete(pOutVal)
                End If

                soutlineName = ResourceLoader.GetString(155425)
                ' methodtype is assigned here. The catch relies on it being non-Nothing to tell
                ' whether status calls were started and need closing.
                methodtype = DisplayName
                DialogHelper.SetMethodOption(ResourceLoader.GetString(155480), methodtype, True)

                ' The Boolean parameter picks the routine: True goes to RemoveCrossGaps, and False
                ' goes to MethodNotDoChangeSet, which also receives soutlineName. Both get the
                ' input class, the output name and the threshold.
                If changeset = True Then
                    fcOutline = FeatureMerger.RemoveCrossGaps(fcInline, InlineName, threshlength_do)
                Else
                    fcOutline = AppPaths.MethodNotDoChangeSet(fcInline, InlineName, threshlength_do, soutlineName)
                End If

                ' A Nothing result counts as failure. An error is added, the status is set with a
                ' different resource string than on success, and it is then reset the same way.
                If fcOutline Is Nothing Then
                    message.AddError(2, ResourceLoader.GetString(153836) & methodtype & soutlineName)
                    DialogHelper.SetMethodOption(ResourceLoader.GetString(54021), methodtype, True)
                    DialogHelper.SetMethodOption(ResourceLoader.GetString(54036), "", False)
                    Exit Sub
                End If


                DialogHelper.SetMethodOption(ResourceLoader.GetString(54127), methodtype, True)
                DialogHelper.SetMethodOption(ResourceLoader.GetString(54036), "", False)

            Catch ex As Exception
                ' The exception text is appended to the error, which is the only report on this
                ' path; nothing is rethrown.
                message.AddError(2, ResourceLoader.GetString(182149) & ex.Message)
                If methodtype IsNot Nothing Then
                    DialogHelper.SetMethodOption(ResourceLoader.GetString(54021), methodtype, True)
                    DialogHelper.SetMethodOption(ResourceLoader.GetString(54036), "", False)
                End If
            End Try

        End Sub

    End Class
End Namespace
