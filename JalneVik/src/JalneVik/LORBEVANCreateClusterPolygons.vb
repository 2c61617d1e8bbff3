' Builds a geoprocessing tool that turns a point feature layer into a polygon feature class. It
' passes the input layer, the output path, a search radius and a delete-overlapping flag to
' AppPaths.CreateClusterPolygons. ParameterInfo defines four parameters in a fixed order, and
' Validate and Execute both read them back by position 0 to 3, so those indexes must keep matching
' that order. Validate runs while values are being edited and builds the output schema ahead of
' time: it clones the input's fields, reshapes them for the output table kind, and packs a
' polygon-typed clone back into the output parameter. Execute unpacks the values again, checks the
' overwrite and license conditions, deletes an existing output only after those checks pass, then
' creates the output while writing progress entries.
Imports System.Text
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App


Namespace JalneVik
''' <summary>
''' The fields below keep state between calls on the same instance, so Validate and Execute share
''' both the cached definitions and the scratch value.
''' </summary>
Public Class LORBEVANCreateClusterPolygons
    Implements IGPFunction
    Implements IGPToolBackground


    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value; Validate and Execute
    ''' overwrite it for each parameter, so its content is only meaningful right after each
    ''' assignment.
    ''' </summary>
    Private gv As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call, so ParameterInfo is built once per
    ''' instance rather than on each validation pass.
    ''' </summary>
    Private pParams As IArray
    Private gpUtils As GPUtilities = New GPUtilities
    ''' <summary>
    ''' The setter discards its value, so whether the tool can run in the background is decided by
    ''' NativeMethods alone.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(41586)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateToolName(109), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1019
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The application directory and the resource string are joined with no separator added
            ' here, so any separator must come from the resource string itself.
            Return My.Application.Info.DirectoryPath + ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ("GPCreateClusterPolygons.xml")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(6096)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.IsModuleLicensed()
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo

        Get
            ' Any failure while building the definitions returns Nothing rather than a partial
            ' array; Validate would then fail on pParams.Count and report through its own catch.
            Try
                ' Set up your parameters here - ORDER is IMPORTANT

                Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit
                Dim pFeatureClassDomain As IGPFeatureClassDomain

                ' First parameter - input feature layer
                pParam = New GPParameter
                ' The domain allows only point geometry, so the first parameter accepts point
                ' layers only.
                pFeatureClassDomain = New GPFeatureClassDomain
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = CType(pFeatureClassDomain, IGPDomain)
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Input Features"
                pParam.Name = "Input_Features"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                ' Second parameter - output feature class
                pParam = New GPParameter
                ' The output is a data element rather than a layer, so Validate can attach a field
                ' list and shape type to it before the feature class exists.
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Polygon Features"
                pParam.Enabled = True
                pParam.Name = "Output_Polygon_Features"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                'Generic Double
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ' No range is set on the radius here; the rule that it must not be negative is
                ' enforced in Validate at index 2.
                pParam.DisplayName = "Search Radius"
                pParam.Enabled = True
                pParam.Name = "Search_Radius"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                'Generic Boolean
                pParam = New GPParameter
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Delete Overlapping"
                pParam.Enabled = True
                pParam.Name = "Delete_Overlapping"
                ' Marked optional, so it may be left unset; Execute still casts the value to
                ' IGPBoolean and reads Value without a check.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                Return pParamArray
            Catch
                Return Nothing
            End Try

        End Get

    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        Dim pMessages As IGPMessages = New GPMessages

        Try
            NativeMethods.Initialize()
            ' Filled on first use only; later calls reuse the same definition array, whose order
            ' must match the indexes tested in the loop.
            If pParams Is Nothing Then pParams = IGPFunction_ParameterInfo

            ' The shared helper does the standard type and required-value checks and yields one
            ' message per parameter, which the loop below overrides by index through ReplaceError.
            pMessages = gpUtils.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)

            ' Loop through each parameter and check for null/empty values

            For i As Integer = 0 To pParams.Count - 1

                Dim pParam As IGPParameter = CType(pParams.Element(i), IGPParameter)
                Dim pParamvar As IGPParameter = CType(paramvalues.Element(i), IGPParameter)

                ' Values may arrive wrapped as variables; unpacking gives the underlying value
                ' before emptiness or text is read.
                gv = gpUtils.UnpackGPValue(pParamvar)
                Dim myCurMessage As IGPMessage = pMessages.GetMessage(i)

                ' Empty parameters keep whatever message the shared validation produced.
                If Not gv.IsEmpty Then
                    If (i = 0) Then
                        If (gpUtils.Exists(gv)) Then
                            Dim sNewName As String = gv.GetAsText()
                            If (sNewName.Contains(ResourceLoader.GetString(53818)) = True) Then
                                'Set new output fc name
                                sNewName = PathNormalizer.TrimSuffix(sNewName)
                            End If

                        End If

                    ElseIf (i = 1) Then

                        Dim sOutputFCName As String = gv.GetAsText()
                        ' When the text contains the resource marker, the suffix is trimmed before
                        ' the table name is derived from the path.
                        If (sOutputFCName.Contains(ResourceLoader.GetString(53818)) = True) Then
                            'Set new output fc name
                            sOutputFCName = PathNormalizer.TrimSuffix(sOutputFCName)
                        End If

                        ' An empty result means the output path does not yet resolve to a table
                        ' name, so the schema step is skipped and the output parameter is left as
                        ' it was.
                        Dim sOutputFCName_ans As String = FieldHelper.GetTableName(sOutputFCName)

                        If (sOutputFCName_ans <> String.Empty) Then
                            'Get the 1. input layer path
                            Dim pParamvar_in1 As IGPParameter
                            Dim pValue_in1 As IGPValue
                            pParamvar_in1 = CType(paramvalues.Element(0), IGPParameter)
                            pValue_in1 = gpUtils.UnpackGPValue(pParamvar_in1)

                            Dim pDETab As IDETable = gpUtils.DecodeDETable(pValue_in1)
                            ' If the input cannot be decoded as a table, the loop ends, so the
                            ' radius check at index 2 is also skipped on that pass; the same holds
                            ' for both error exits below.
                            If pDETab Is Nothing Then Exit For

                            Dim pDEFC As IDEFeatureClass = CType(pDETab, IDEFeatureClass)

                            Dim pFieldsEdit As IFieldsEdit = CType(pDETab.Fields, IFieldsEdit)
                            Dim pClone As IClone
                            ' Create new fields collection
                            pClone = CType(pFieldsEdit, IClone)
                            ' Cloning the input's field collection lets the output schema be
                            ' edited without changing the input's data element.
                            Dim pFieldsEditClone As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            Dim pOutFields As IFields = Nothing

                            ' The derived name picks the schema: one value gives cluster polygon
                            ' fields, two others give scale-rank fields after a Z check, and any
                            ' other value is reported as an error on the output parameter.
                            If sOutputFCName_ans = ResourceLoader.GetString(62093) Then

                                pOutFields = FieldHelper.DefineClusterPolyFields(CType(pFieldsEditClone, IFields), Nothing)

                            ElseIf sOutputFCName_ans = ResourceLoader.GetString(66182) Or sOutputFCName_ans = ResourceLoader.GetString(62112) Then

                                Dim bHasZ As Boolean = True

                                ' Only when the Z state can be read and is False is the output
                                ' rejected; if TryGetHasZ fails, bHasZ keeps its True default and
                                ' validation goes on.
                                If FieldHelper.TryGetHasZ(sOutputFCName, bHasZ) Then
                                    If bHasZ = False Then
                                        pMessages.ReplaceError(i, 2, (pParam.DisplayName & ResourceLoader.GetString(155214)))
                                        Exit For
                                    End If
                                End If

                                pOutFields = FieldHelper.DefineScaleRankFields(CType(pFieldsEditClone, IFields))

                            Else

                                pMessages.ReplaceError(i, 2, (pParam.DisplayName & ResourceLoader.GetString(155366)))
                                Exit For

                            End If


                            ' If a field builder returns Nothing, the unchanged clone of the input
                            ' fields becomes the output schema.
                            If Not (pOutFields Is Nothing) Then
                                pFieldsEditClone = CType(pOutFields, IFieldsEdit)
                            End If

                            ' The named integer field is added only when missing, so repeated
                            ' validation passes never add it twice.
                            Dim lOID_Index As Long = pFieldsEditClone.FindField(ResourceLoader.GetString(64580))
                            If lOID_Index = -1 Then
                                Dim pTempFieldEdit As IFieldEdit = New Field
                                pTempFieldEdit.Name_2 = ResourceLoader.GetString(64580)
                                pTempFieldEdit.Type_2 = esriFieldType.esriFieldTypeInteger
                                pFieldsEditClone.AddField(CType(pTempFieldEdit, IField))
                            End If

                            ' The output value is cloned and the clone is changed, so the schema
                            ' is written into the packed parameter rather than into the shared gv
                            ' object.
                            pClone = CType(gv, IClone)
                            Dim pGPValueClone As IGPValue = CType(pClone.Clone, IGPValue)

                            'Set in FC the output shape type
                            Dim pDEFClonewrite As IDEFeatureClass = CType(pGPValueClone, IDEFeatureClass)
                            'Set to polygon, the tool writes cluster polygons
                            pDEFClonewrite.ShapeType = esriGeometryType.esriGeometryPolygon

                            'IDEFeatureClass -> IDETable
                            Dim pDETableClonewrite As IDETable = CType(pDEFClonewrite, IDETable)
                            pDETableClonewrite.Fields = CType(pFieldsEditClone, IFields)
                            pGPValueClone = CType(pDETableClonewrite, IGPValue)
                            ' Packing writes the changed data element back into the caller's
                            ' parameter, which is how the output's fields and polygon shape become
                            ' visible before the tool runs.
                            gpUtils.PackGPValue(pGPValueClone, pParamvar)
                        End If


                    ElseIf (i = 2) Then
                        ' CDbl raises on text that is not numeric, which ends in the catch with a
                        ' generic error; a radius of exactly 0 passes this check.
                        If CDbl(gv.GetAsText) < 0 Then
                            pMessages.ReplaceError(i, 2, (pParam.DisplayName & ResourceLoader.GetString(153445)))
                        End If


                    ElseIf (i = 3) Then
                    End If
                End If

            Next i
            Return pMessages

        Catch
            ' The messages built so far are kept and the error text from Err is appended to them.
            pMessages.AddError(2, "Unexpected Error: Function Validate. Error: " & Err.Description & ".")
            Return pMessages
        End Try

    End Function


    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        Dim FC_in1 As IFeatureClass = Nothing


        ' Records whether the start entry was written, so the catch writes the closing entry only
        ' when one was opened.
        Dim bProgressOpen As Boolean = False
        Try
            'Get Parameter
            Dim pParams As IArray = paramvalues
            Dim ppParam1 As IGPParameter = CType(pParams.Element(0), IGPParameter)
            gv = ppParam1.Value
            ' Each of the four parameters is unpacked only when it is a variable, the same way in
            ' every case.
            If TypeOf gv Is IGPVariable Then gv = gpUtils.UnpackGPValue(gv)
            gpUtils.DecodeFeatureLayer(gv, FC_in1, Nothing)

            Dim ppParam2 As IGPParameter = CType(pParams.Element(1), IGPParameter)
            gv = ppParam2.Value
            If TypeOf gv Is IGPVariable Then gv = gpUtils.UnpackGPValue(gv)
            Dim sOutFC As String = gv.GetAsText()


            Dim pGPSetting As IGeoProcessorSettings
            pGPSetting = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is allowed only when the overwrite setting is on; it is kept in
            ' pOutVal and deleted later, after the license checks, so a failed check leaves it in
            ' place.
            If (gpUtils.Exists(gv)) Then

                If (pGPSetting.OverwriteOutput = True) Then
                    pOutVal = gv
                Else
                    message.AddError(2, sOutFC & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            Dim ppParam3 As IGPParameter = CType(pParams.Element(2), IGPParameter)
            gv = ppParam3.Value
            If TypeOf gv Is IGPVariable Then gv = gpUtils.UnpackGPValue(gv)
            Dim dSearchRadius As Double = CDbl(gv.GetAsText)


            Dim ppParam4 As IGPParameter = CType(pParams.Element(3), IGPParameter)
            gv = ppParam4.Value
            If TypeOf gv Is IGPVariable Then gv = gpUtils.UnpackGPValue(gv)
            Dim gvBool As IGPBoolean = CType(gv, IGPBoolean)
            Dim bDeleteOverlap As Boolean = gvBool.Value

            ' This sum check and the extension check both exit through NativeMethods with the same
            ' license message instead of the geoprocessing messages, so the tool ends without an
            ' error entry and nothing has been deleted yet.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If Not KeyTable.IsExtensionLicensed(KeyTable.GetExtensionCode()) Then
                Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A warning is added before the existing output is deleted so the overwrite shows up
            ' in the tool's messages.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sOutFC & ResourceLoader.GetString(153542))
                gpUtils.Delete(pOutVal)
            End If

            Dim strPref As String = String.Empty
            Dim sToolName As String = IGPFunction_DisplayName
            ' The start entry is written before the output is created; every exit after this
            ' writes the closing entry with the same resource key, the catch included through
            ' bProgressOpen.
            Call DialogHelper.WriteInfoEntry(ResourceLoader.GetString(54010), sToolName, True)
            bProgressOpen = True
            ' strPref starts empty; whatever text it holds after the call is appended to the
            ' failure message below.
            Dim Output_fc As IFeatureClass = AppPaths.CreateClusterPolygons(FC_in1, sOutFC, dSearchRadius, bDeleteOverlap, strPref)

            ' A Nothing result signals failure: an error message, a failure entry and the closing
            ' entry are written, and the tool returns.
            If Output_fc Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & sToolName & strPref)
                Call DialogHelper.WriteInfoEntry(ResourceLoader.GetString(54021), sToolName, True)
                Call DialogHelper.WriteInfoEntry(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            Call DialogHelper.WriteInfoEntry(ResourceLoader.GetString(54127), sToolName, True)
            Call DialogHelper.WriteInfoEntry(ResourceLoader.GetString(54036), "", False)

        Catch
            ' Any exception after the parameters are read ends here; the closing entry is written
            ' only if the start entry was, keeping the two paired.
            message.AddError(2, "Unexpected Error: Function Execute. Error: " & Err.Description)
            If bProgressOpen Then Call DialogHelper.WriteInfoEntry(ResourceLoader.GetString(54036), "", False)
        End Try


    End Sub

End Class
End Namespace
