' Runs a geoprocessing tool that passes point features and polygon settings to
' OutputBuilder.RegularFeaturesPolygon, which writes the output feature class. The framework gets
' seven parameter definitions from ParameterInfo and calls Validate while values are edited.
' Validate checks the values against those definitions and fills in the output schema: a polygon
' shape and an Area field copied from the input's fields. Execute reads the same seven positions
' in order, then checks for an existing output, the inputs, a lookup-table sum and the licence
' before any output is deleted or created. The parameter order is the contract between all three
' members, so adding or moving a parameter means updating every index in Validate and Execute.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App
Namespace JalneVik
    ''' <summary>
    ''' The geoprocessing framework calls these members through the IGPFunction and
    ''' IGPToolBackground interfaces, which is why most of them are private.
    ''' </summary>
    Public Class LORBEVANPointsToRegularPolygons : Implements IGPFunction, IGPToolBackground

        ''' <summary>
        ''' Scratch value that both Validate and Execute overwrite for each parameter they read, so
        ''' it carries nothing meaningful between calls.
        ''' </summary>
        Private pGPVal As IGPValue
        ''' <summary>
        ''' Built lazily by Validate. Execute reads the runtime values array from a local array, and
        ''' both methods index the same seven positions.
        ''' </summary>
        Private pParamInfo As IArray
        ''' <summary>
        ''' One utilities object serves every unpack, pack, decode, exists and delete call in the
        ''' class.
        ''' </summary>
        Private psGeoProcComUitlies As GPUtilities = New GPUtilitiesClass

        Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                ' Background execution is offered only when NativeMethods.IsDesktopLicensed
                ' returns True, and the setter ignores any value assigned to it.
                Return NativeMethods.IsDesktopLicensed()
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Private ReadOnly Property IGPFunction_DisplayName As String Implements IGPFunction.DisplayName
            Get
                Return "Point To Regular Polygon"
            End Get
        End Property
        Private ReadOnly Property IGPFunction_FullName As IName Implements IGPFunction.FullName
            Get
                Return CType(NameFactory.CreateFunctionName(117), IName)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
            Get
                Return 1100
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
            Get
                Return AppServices.ApplicationInstance.Info.DirectoryPath & "\FishNet.pdf"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
            Get
                Return "PointsToRegularPolygons.xml"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
            Get
                Return "PointsToRegularPolygons"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_DialogCLSID As UID Implements IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' The framework treats the tool as unavailable whenever KeyTable.IsArcInfoLicensed
            ' returns False.
            Return KeyTable.IsArcInfoLicensed()
        End Function

        ''' <summary>
        ''' Builds a new array on every read, in a fixed order: 0 input points, 1 output class, 2
        ''' sides, 3 edge, 4 rotation, 5 area field, 6 distance.
        ''' </summary>
        Private ReadOnly Property IGPFunction_ParameterInfo As IArray Implements IGPFunction.ParameterInfo
            Get
                Dim psUID As UID = New UIDClass
                Try
                    ' This UID becomes the ControlCLSID of the Area Field parameter below.
                    psUID.Value = "{FBF8C3FB-0480-11D2-8D21-080009EE4E51}"
                    Dim psParameterArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                    Dim pParameter As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    Dim pDomain As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                    ' Only point geometry is accepted for the input layer, so polygon or line
                    ' layers fail validation.
                    pDomain.AddType(esriGeometryType.esriGeometryPoint)

                    pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                    pParameter.Domain = pDomain
                    pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = "Input Point Features"
                    pParameter.Name = "Input_Point_Feature"

                    pParameter.Enabled = True
                    ' Required parameters must have a value before the framework lets Execute run;
                    ' only Rotation, Area Field and Distance are optional.
                    pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                    psParameterArray.Add(pParameter)

                    pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    pParameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                    pParameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pParameter.DisplayName = "Output Feature Class"
                    pParameter.Enabled = True
                    pParameter.Name = "Output_Feature_Class"
                    pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                    psParameterArray.Add(pParameter)

                    pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongTypeClass
                    pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPLongClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = "Number of Sides"
                    pParameter.Enabled = True
                    pParameter.Name = "Number_of_Sides"
                    pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                    ' The side count is limited to 3 through 100 with both ends inclusive, so 2 or
                    ' 101 is rejected during validation and an empty value is not allowed.
                    Dim pNumericDomain As IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomainClass
                    pNumericDomain.AllowEmpty = False
                    pNumericDomain.LowLimit = 3
                    pNumericDomain.LowLimitInclusive = True
                    pNumericDomain.SetHighLimit(True, 100)
                    pParameter.Domain = pNumericDomain
                    psParameterArray.Add(pParameter)

                    pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
                    pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = "Polygon Edge"
                    pParameter.Enabled = True
                    pParameter.Name = "Polygon_Edge"
                    pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                    ' The first string of each pair is the value that Execute reads through
                    ' GetAsText and passes to OutputBuilder unchanged, for example "Midpoint"; the
                    ' second is the text shown in the list.
                    Dim pDomCode As IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
                    pDomCode.AddStringCode("Apex", "Corner")
                    pDomCode.AddStringCode("Vertex", "Start Vertex")
                    pDomCode.AddStringCode("Midpoint", "Edge Midpoint")

                    pParameter.Domain = pDomCode
                    psParameterArray.Add(pParameter)

                    pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                    pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = "Rotation"
                    pParameter.Name = "Rotation"
                    pParameter.Enabled = True
                    ' When Rotation is left empty or is not numeric, Execute treats it as 0.
                    pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                    psParameterArray.Add(pParameter)

                    pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                    ' The field list offers only double, integer, single and small-integer fields.
                    Dim pDomField As IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                    pDomField.AddType(esriFieldType.esriFieldTypeDouble)
                    pDomField.AddType(esriFieldType.esriFieldTypeInteger)
                    pDomField.AddType(esriFieldType.esriFieldTypeSingle)
                    pDomField.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    pParameter.Domain = pDomField

                    pParameter.Value = New ESRI.ArcGIS.Geodatabase.FieldClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = "Area Field"

                    pParameter.Enabled = True
                    ' The dependency name must match the input parameter's Name,
                    ' "Input_Point_Feature", so that the field list is filled from the chosen
                    ' point layer.
                    pParameter.AddDependency("Input_Point_Feature")

                    pParameter.Name = "Area_Field"
                    pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                    pParameter.ControlCLSID = psUID
                    psParameterArray.Add(pParameter)

                    pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                    pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = "Distance"
                    pParameter.Name = "Distance"
                    pParameter.Enabled = True
                    pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                    psParameterArray.Add(pParameter)

                    ' The array holds seven definitions; Validate loops over all of them and
                    ' Execute reads indexes 0 through 6.
                    Return psParameterArray

                Catch ex As Exception
                    ' Any failure returns Nothing rather than a partial array.
                    Return Nothing

                End Try
            End Get
        End Property

        Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim pFeatureClass As IFeatureClass = Nothing
            Dim gpMessage As IGPMessage
            Dim iHold As Integer
            Dim gpMessages As IGPMessages = New GPMessagesClass
            Dim Param1 As IGPParameter
            Dim pFeatureLayerParam As IGPParameter
            Dim OutName As String = String.Empty
            Try

                ' Runs first on every validation pass, before the definitions are read or checked.
                NativeMethods.PatchParameters()


                ' ParameterInfo builds a new array each time, so the definitions are built once
                ' and cached; every later validation pass reuses the same objects.
                If pParamInfo Is Nothing Then pParamInfo = IGPFunction_ParameterInfo
                ' InternalValidate checks the values against the cached definitions, and the loop
                ' below reads the resulting messages by the same index as the parameters.
                gpMessages = psGeoProcComUitlies.InternalValidate(pParamInfo, paramvalues, updateValues, True, envMgr)

                For iHold = 0 To pParamInfo.Count - 1
                    Param1 = pParamInfo.Element(iHold)
                    pFeatureLayerParam = paramvalues.Element(iHold)

                    ' Values are unpacked so that model variables are checked by their underlying
                    ' value.
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pFeatureLayerParam)

                    gpMessage = gpMessages.GetMessage(iHold)
                    ' Empty values are skipped, so the output schema is only filled in once an
                    ' output path has been entered.
                    If (Not pGPVal.IsEmpty) Then

                        If (iHold = 0) Then
                            If (psGeoProcComUitlies.Exists(pGPVal)) Then
                                OutName = pGPVal.GetAsText

                                ' A path containing "|" is rewritten by
                                ' PathNormalizer.ReplaceFileName before it is used as a name.
                                If OutName.Contains("|") Then OutName = PathNormalizer.ReplaceFileName(OutName)

                            End If

                        ElseIf (iHold = 1) Then
                            Dim DEFeatureClassName As String = pGPVal.GetAsText
                            If DEFeatureClassName.Contains("|") Then DEFeatureClassName = PathNormalizer.ReplaceFileName(DEFeatureClassName)

                            ' The shape is worked out from the output's full class name; an empty
                            ' result leaves the output value exactly as the user entered it.
                            Dim ShapeName As String = FieldHelper.ShapeTypeByFullClassName(DEFeatureClassName)

                            If (ShapeName <> String.Empty) Then

                                Dim param6 As IGPParameter
                                ' The field list comes from the input points at index 0, not from
                                ' the output parameter.
                                param6 = paramvalues.Element(0)
                                Dim gpVal As IGPValue
                                gpVal = psGeoProcComUitlies.UnpackGPValue(param6)
                                Dim pDETable As IDETable
                                pDETable = psGeoProcComUitlies.DecodeDETable(gpVal)

                                ' Exit For stops checking the remaining parameters, but the
                                ' messages gathered so far are still returned.
                                If (pDETable Is Nothing) Then
                                    Exit For
                                End If

                                Dim pEditDEFeatureClass As IDEFeatureClass = pDETable
                                Dim pFieldsEdit As IFieldsEdit = pDETable.Fields
                                Dim pClone As IClone
                                pClone = pFieldsEdit
                                ' The input's field set is cloned so that clearing or adding
                                ' fields never changes the input table's own field set.
                                Dim pFieldsEdit1 As IFieldsEdit = pClone.Clone
                                Dim pFields As IFields = Nothing

                                ' Polygon and Line/Polyline names each get their own field
                                ' clearing; any other shape, such as a point class, becomes an
                                ' error on the output parameter.
                                If (ShapeName = ("Polygon")) Then

                                    pFields = FieldHelper.PolygonsFieldsClearing(pFieldsEdit1, Nothing)

                                ElseIf (ShapeName = ("Line") Or ShapeName = ("Polyline")) Then

                                    Dim OK_Found As Boolean = True
                                    ' An error is raised only when IsPolylineShape returns True
                                    ' and OK_Found has been left False; any other result goes on
                                    ' to clear the polyline fields.
                                    If FieldHelper.IsPolylineShape(DEFeatureClassName, OK_Found) Then

                                        If (OK_Found = False) Then

                                            ' ReplaceError puts error code 2 in place of the
                                            ' output parameter's message and then leaves the loop.
                                            gpMessages.ReplaceError(iHold, 2, Param1.DisplayName & " Is Not Polyline Type")
                                            Exit For
                                        End If
                                    End If

                                    pFields = FieldHelper.PolylinesFieldsClearing(pFieldsEdit1)

                                Else '(Point Shape)

                                    gpMessages.ReplaceError(iHold, 2, Param1.DisplayName & " Is Not Polygon Type")
                                    Exit For


                                End If

                                ' If the clearing helper returns Nothing, the unchanged clone is
                                ' kept.
                                If (pFields IsNot Nothing) Then pFieldsEdit1 = pFields

                                ' FindField returns -1 when the field is absent, and only then is
                                ' an integer Area field added; if the input already has an Area
                                ' field, it is kept with whatever type it has.
                                Dim lAreaIndex As Long = pFieldsEdit1.FindField("Area")

                                If lAreaIndex = -1 Then
                                    Dim pFieldEdit As IFieldEdit = New Field

                                    pFieldEdit.Name = "Area"
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeInteger

                                    pFieldsEdit1.AddField(pFieldEdit)

                                End If

                                pClone = pGPVal
                                ' The output value is cloned, and the clone rather than the
                                ' original is reshaped and packed back.
                                Dim pGPValOutputFC As IGPValue = pClone.Clone

                                pEditDEFeatureClass = pGPValOutputFC

                                ' The output is always set to polygon geometry, whatever shape
                                ' name was found above.
                                pEditDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon

                                pDETable = pEditDEFeatureClass

                                pDETable.Fields = pFieldsEdit1
                                pGPValOutputFC = pDETable

                                ' Packing the edited clone into the output parameter lets the
                                ' dialog and downstream tools see the polygon schema before
                                ' Execute runs.
                                psGeoProcComUitlies.PackGPValue(pGPValOutputFC, pFeatureLayerParam)
                            End If
                        ElseIf (iHold = 2) Then
                        ElseIf (iHold = 3) Then

                        ElseIf (iHold = 4) Then
                        ElseIf (iHold = 5) Then
                        ElseIf (iHold = 6) Then
                        End If
                    End If
                Next iHold

                ' The messages from InternalValidate are returned together with any errors that
                ' replaced them.
                IGPFunction_Validate = gpMessages


            Catch ex As Exception
                ' Err.Description holds the caught exception's text, which is added as error code
                ' 2.
                gpMessages.AddError(2, "Error in Validation [" & Err.Description & "]")
                IGPFunction_Validate = gpMessages

            End Try


        End Function

        Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim bDouble As Boolean = False
            Dim pEnumDataMap As IFeatureClass = Nothing
            Dim bProgressOpen As Boolean = False
            Try
                ' From here a local pParamInfo holds the runtime values; the field keeps the parameter definitions.
                Dim pParamInfo As IArray = paramvalues


                Dim param1 As IGPParameter
                ' DecodeFeatureLayer fills pEnumDataMap with the input feature class, which is
                ' used later by FindField and by OutputBuilder.
                param1 = pParamInfo.Element(0)
                pGPVal = param1.Value

                Dim pFLayer As IQueryFilter
                ' Values supplied as variables, for example from a model, are unpacked first;
                ' every parameter read below repeats this step.
                If (TypeOf pGPVal Is IGPVariable) Then
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pGPVal)
                End If
                pFLayer = Nothing
                psGeoProcComUitlies.DecodeFeatureLayer(pGPVal, pEnumDataMap, pFLayer)

                param1 = pParamInfo.Element(1)
                pGPVal = param1.Value

                If (TypeOf pGPVal Is IGPVariable) Then
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pGPVal)
                End If

                ' The output path text is passed to OutputBuilder and also appears in the
                ' messages.
                Dim outfc As String = pGPVal.GetAsText

                Dim pGeoSettings As IGeoProcessorSettings
                pGeoSettings = envMgr

                ' An existing output is deleted only when the environment allows overwriting, and
                ' only after the checks below have passed. Otherwise the tool stops with an error
                ' and writes nothing.
                Dim pOutVal As IGPValue = Nothing
                If (psGeoProcComUitlies.Exists(pGPVal)) Then

                    If (pGeoSettings.OverwriteOutput = True) Then
                        pOutVal = pGPVal
                    Else
                        message.AddError(2, outfc & " exists. Cannot overwrite.")

                        ' Exiting here happens before the progress dialog opens, so nothing needs
                        ' to be reset.
                        Exit Sub
                    End If
                End If

                param1 = pParamInfo.Element(2)
                pGPVal = param1.Value
                If (TypeOf pGPVal Is IGPVariable) Then
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pGPVal)
                End If


                Dim iSides As Integer
                ' The side count is already limited to 3–100 by validation; text that cannot
                ' convert to an Integer throws and is reported by the Catch.
                iSides = CType(pGPVal.GetAsText, Integer)


                param1 = pParamInfo.Element(3)
                pGPVal = param1.Value
                If (TypeOf pGPVal Is IGPVariable) Then
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pGPVal)

                End If

                ' The edge value is one of the coded strings Apex, Vertex or Midpoint.
                Dim pEdge As String = pGPVal.GetAsText
                param1 = pParamInfo.Element(4)
                pGPVal = param1.Value
                If (TypeOf pGPVal Is IGPVariable) Then
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pGPVal)

                End If

                Dim dAngle As Double
                ' Non-numeric or empty rotation becomes 0, and negatives are raised to 0; for
                ' example, -30 becomes 0 while 15.5 is kept.
                If IsNumeric(pGPVal.GetAsText) Then

                    dAngle = CType(pGPVal.GetAsText, Double)
                    If dAngle <= 0 Then dAngle = 0

                Else
                    dAngle = 0

                End If
                param1 = pParamInfo.Element(5)
                pGPVal = param1.Value

                If (TypeOf pGPVal Is IGPVariable) Then
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pGPVal)

                End If


                Dim aName As String = pGPVal.GetAsText
                ' If the named field exists in the input, rotation is forced to 0 and the name is
                ' kept; otherwise the name is cleared. For example, rotation 45 with an existing
                ' area field gives dAngle 0.
                If (pEnumDataMap.FindField(aName) <> -1) Then
                    dAngle = 0
                Else
                    aName = ""
                End If

                If (dAngle > 0) Then
                    bDouble = False

                End If

                param1 = pParamInfo.Element(6)
                pGPVal = param1.Value
                If (TypeOf pGPVal Is IGPVariable) Then
                    pGPVal = psGeoProcComUitlies.UnpackGPValue(pGPVal)
                End If


                Dim dDistance As Double
                ' Distance text that is not numeric counts as 0.
                If IsNumeric(pGPVal.GetAsText) Then
                    dDistance = CType(pGPVal.GetAsText, Double)

                Else
                    dDistance = 0
                End If

                ' At least one size source is required: with no matching area field and a distance
                ' of 0, an error is added and nothing is written.
                If (aName = "") And (dDistance = 0) Then

                    message.AddError(2, "Either Area field or Distance has to be defined")
                    Exit Sub
                End If

                ' The three LookupTables.Offsets entries must combine to exactly 10; otherwise a
                ' message box is shown and the tool ends without writing output.
                If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                    NativeMethods.ShowMessageBox("This version of the program is not valid.")
                    Exit Sub

                End If

                ' The licence from GetDesktopLicence must pass MatchesLicence, or the tool ends in
                ' the same way.
                If (Not KeyTable.MatchesLicence(KeyTable.GetDesktopLicence())) Then
                    NativeMethods.ShowMessageBox("This version of the program is not valid.")
                    Exit Sub

                End If

                Dim pTitle, pProgressName, pErrorTail, pText As String
                Dim bShow As Boolean

                pErrorTail = " ..."
                pTitle = IGPFunction_DisplayName
                pProgressName = "Create Regular Polygons. ... ..."
                bShow = True

                ' bProgressOpen records that the progress dialog is showing, so that the Catch can
                ' reset it.
                DialogHelper.SetProgress(pProgressName, pTitle, bShow)
                bProgressOpen = True

                ' An existing output is deleted only here, after every check has passed, and a
                ' warning is added first.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(outfc & " existed and will be deleted.")
                    psGeoProcComUitlies.Delete(pOutVal)
                End If

                Dim pFeatureClass As IFeatureClass
                ' OutputBuilder receives the input class, output path, sides, edge code, rotation,
                ' bDouble, area field name and distance; a Nothing result means no class was
                ' produced.
                pFeatureClass = OutputBuilder.RegularFeaturesPolygon(pEnumDataMap, outfc, iSides, pEdge, dAngle, bDouble, aName, dDistance)
                ' On failure, an error is added, the progress dialog shows a stop prompt and then
                ' resets to Ready before the tool exits.
                If pFeatureClass Is Nothing Then
                    message.AddError(2, "Error occured while processing " & pTitle & pErrorTail)
                    pProgressName = "Close the Progress Bar to Stop Process?"
                    bShow = True
                    DialogHelper.SetProgress(pProgressName, pTitle, bShow)
                    pProgressName = "Ready"
                    pText = ""
                    bShow = False
                    DialogHelper.SetProgress(pProgressName, pText, bShow)
                    Exit Sub
                End If

                ' On success, the dialog shows completion and then resets to Ready with an empty
                ' title.
                pText = "Process completed."
                bShow = True
                DialogHelper.SetProgress(pText, pTitle, bShow)
                pText = "Ready"
                pProgressName = ""
                bShow = False
                DialogHelper.SetProgress(pText, pProgressName, bShow)

            Catch ex As Exception
                ' Any exception is reported as error code 2, and the progress dialog is reset only
                ' if it was opened.
                message.AddError(2, "Error in Function : [" & Err.Description)
                If bProgressOpen Then DialogHelper.SetProgress("Ready", "", False)

            End Try

        End Sub

    End Class

End Namespace
