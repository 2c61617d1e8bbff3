' Defines a geoprocessing tool that takes a polyline layer, an output name, a distance, a units
' choice and an optional offset, and produces a point feature class through
' OutputBuilder.GetPointsAlongLinesFC. ParameterInfo fixes the five parameters by position, and
' Validate and Execute both read them by those same indexes, so their order must stay in step
' across all three. Validate also describes the output before the run by cloning the input fields,
' adding distance_along, distance_from and offset_at, and packing a point-shaped derived value
' into the output parameter. Execute reads the values, handles an existing output, runs two
' licence checks, then drives a progress dialog around the call that builds the points.
Imports System.Text
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik

    ''' <summary>
    ''' Instances keep state between calls: a parameter array that Validate fills and Execute
    ''' replaces and clears, plus a scratch value field.
    ''' </summary>
    Public Class LORBEVANPointsAlongPolylines
        Implements IGPFunction, IGPToolBackground
        ' parameter values
        Private pInputFeatureLayer As IGPValue
        ''' <summary>
        ''' In Validate this holds the parameter definitions from ParameterInfo, while Execute sets
        ''' it to the run's parameter values and sets it back to Nothing in its Finally block.
        ''' </summary>
        Private pInputParameterInfoArray As IArray
        ''' <summary>
        ''' One helper instance is shared by Validate and Execute for unpacking, packing, decoding,
        ''' existence checks and deletion of geoprocessing values.
        ''' </summary>
        Private gpUtilities As GPUtilities = New GPUtilitiesClass()

        Public Sub New()
        End Sub


        ''' <summary>
        ''' NativeMethods.IsBackgroundAllowed decides on each read whether the tool may run in the
        ''' background; the setter discards the value it is given, so assigning this property has no
        ''' effect.
        ''' </summary>
        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                Return NativeMethods.IsBackgroundAllowed()
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property
#Region "IGPFunction Members"
        Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return "Points Along polyline"
            End Get
        End Property

        Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                Return CType(NameFactory.CreateName(99), IName)
            End Get
        End Property

        Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1097
            End Get
        End Property

        Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' The help file is looked up in the running application's directory, so it must be
                ' installed alongside it.
                Return System.IO.Path.Combine(AppServices.ApplicationInstance.Info.DirectoryPath, "VelriVan.chm")
            End Get
        End Property

        Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return "pointsalongline.xml"
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                ' This is the tool's internal name, kept separate from the text shown in
                ' DisplayName.
                Return "ETPointsAlongPolyline"
            End Get
        End Property

        Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the framework to show its default parameter dialog.
                Return Nothing
            End Get
        End Property

        Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Licensing is delegated to KeyTable; Execute makes a separate licence check of its
            ' own before doing any work.
            Return KeyTable.IsLicensed()
        End Function


        '----------------------------
        Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get

                ' Five parameters are built in a fixed order: 0 input polyline layer, 1 output
                ' feature class, 2 distance, 3 units, 4 offset. Validate and Execute address them
                ' by these indexes, so inserting or reordering one here means changing both. Every
                ' call creates fresh objects.
                Try
                    'Creating a geoprocessing array object
                    Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass()
                    'Creating a parameter object
                    Dim param As IGPParameterEdit = New GPParameterClass()


                    '
                    'PARAMETERS
                    '------------------------
                    ' param 0: input polyline feature class
                    Dim pFcLineDomain As IGPFeatureClassDomain
                    ' The feature class domain admits only polyline geometry, so the input
                    ' parameter accepts only polyline layers.
                    pFcLineDomain = New GPFeatureClassDomainClass

                    'Setting the type
                    pFcLineDomain.AddType(esriGeometryType.esriGeometryPolyline)
                    ' The data type is a feature layer rather than a feature class, so Execute has
                    ' to decode the layer to reach the feature class behind it.
                    param.DataType = New GPFeatureLayerTypeClass
                    'Setting the Domain
                    param.Domain = CType(pFcLineDomain, IGPDomain)

                    'Setting the Value
                    param.Value = New GPFeatureLayerClass

                    ' Input Parameter
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                    'Setting the Display Name
                    param.DisplayName = "Input Polyline Features"

                    'Setting the Parameter Name
                    param.Name = "in_polylinefeaturelayer"

                    param.Enabled = True

                    ' Datatype required
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' Add parameter to paramArray
                    [paramArray].Add(param)


                    ' param 1: Output point feature class
                    param = New GPParameterClass


                    'Setting the type
                    param.DataType = New DEFeatureClassTypeClass
                    'Setting the Value
                    param.Value = New DEFeatureClassClass

                    ' Output Parameter
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput

                    'Setting the Display Name
                    param.DisplayName = "Output Features"

                    param.Enabled = True
                    'Setting the Parameter Name
                    param.Name = "out_points_fc"

                    ' Datatype required
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' Add  parameter to paramArray
                    [paramArray].Add(param)

                    ' param 2: Distance
                    param = New GPParameterClass

                    'Setting the type
                    param.DataType = New GPDoubleTypeClass
                    'Setting the Value
                    param.Value = New GPDoubleClass

                    ' Input Parameter
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                    'Setting the Display Name
                    param.DisplayName = "Distance"

                    param.Enabled = True
                    'Setting the Parameter Name
                    param.Name = "in_distance"


                    ' Datatype required
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' Add  parameter to paramArray
                    [paramArray].Add(param)


                    'param 3 : Units
                    param = New GPParameterClass
                    'Setting the type
                    param.DataType = New GPStringTypeClass
                    'Setting the Value
                    param.Value = New GPStringClass

                    ' Input Parameter
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                    'Setting the Display Name
                    param.DisplayName = "Units"

                    param.Enabled = True
                    'Setting the Parameter Name
                    param.Name = "units"
                    ' Datatype required
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' Set Domain values
                    Dim pCodedValueDomain As IGPCodedValueDomain = New GPCodedValueDomainClass
                    ' Add values to domain
                    pCodedValueDomain.AddStringCode(ResourceLoader.GetString(55840), ResourceLoader.GetString(55840))
                    pCodedValueDomain.AddStringCode(ResourceLoader.GetString(55820), ResourceLoader.GetString(55820))
                    pCodedValueDomain.AddStringCode(ResourceLoader.GetString(55829), ResourceLoader.GetString(55829))
                    ' The coded-value domain limits units to the three resource strings above,
                    ' each used as both code and name, so the text Execute reads for parameter 3
                    ' is that string itself.
                    param.Domain = CType(pCodedValueDomain, IGPDomain)

                    ' Add  parameter to paramArray
                    [paramArray].Add(param)

                    'param 4 : Offset
                    param = New GPParameterClass
                    'Setting the type
                    param.DataType = New GPDoubleTypeClass
                    'Setting the Value
                    param.Value = New GPDoubleClass

                    ' Input Parameter
                    param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                    'Setting the Display Name
                    param.DisplayName = "Offset"

                    ' Offset is the only optional parameter; when it is left empty, Execute treats
                    ' it as 0.
                    param.Enabled = True
                    'Setting the Parameter Name
                    param.Name = "in_offset"

                    'optional Parameter
                    param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                    ' Add  parameter to paramArray
                    [paramArray].Add(param)


                    ParameterInfo = [paramArray]
                Catch
                    ' Any failure while building returns Nothing instead of a partial array;
                    ' Validate then fails on its first use of the cache and reports through its
                    ' own Catch.
                    ParameterInfo = Nothing
                End Try

            End Get
        End Property

        ''' <summary>
        ''' Runs the framework's standard validation first, then adds checks per parameter: the
        ''' output name decides which extra fields the output receives, and distance and offset must
        ''' not be negative.
        ''' </summary>
        Public Function Validate(ByVal paramValues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            'Validate should check parameter values and internal parameters before execution.
            Dim pOutputMSG As IGPMessages = New GPMessagesClass
            Try
                NativeMethods.InitializeLicense()

                ' ParameterInfo builds new objects on every call, so it is built once and cached. Execute
                ' clears the cache when it is done, so the next Validate rebuilds the definitions.
                If pInputParameterInfoArray Is Nothing Then
                    pInputParameterInfoArray = ParameterInfo
                End If
                ' InternalValidate returns one message per parameter, in the same order as the
                ' definitions; the loop below relies on that to replace message i for parameter i.
                pOutputMSG = gpUtilities.InternalValidate(pInputParameterInfoArray, paramValues, updateValues, True, envMgr)

                'check other properties
                Dim i As Integer
                ' The loop walks the definitions and reads paramValues at the same index, so
                ' paramValues must have at least as many elements as ParameterInfo defines.
                For i = 0 To pInputParameterInfoArray.Count - 1

                    Dim pParamInfo As IGPParameter = CType(pInputParameterInfoArray.Element(i), IGPParameter)
                    Dim pGPParameter As IGPParameter = CType(paramValues.Element(i), IGPParameter)
                    pInputFeatureLayer = gpUtilities.UnpackGPValue(pGPParameter)
                    Dim pMessage As IGPMessage = pOutputMSG.GetMessage(i)
                    ' Parameters with empty values get none of the checks below.
                    If Not pInputFeatureLayer.IsEmpty Then
                        If i = 0 Then
                            ' check if input layer is correct
                            If gpUtilities.Exists(pInputFeatureLayer) Then

                                Dim strFeatlyr As String = pInputFeatureLayer.GetAsText()
                                If strFeatlyr.Contains(";") Then
                                    strFeatlyr = PathNormalizer.GetTextBeforeSemicolon(strFeatlyr)

                                End If

                            End If
                        ElseIf i = 1 Then ' check ouput name is correct
                            Dim OutFcName As String = pInputFeatureLayer.GetAsText()
                            ' An output text containing a semicolon is reduced by
                            ' PathNormalizer.GetTextBeforeSemicolon, and that reduced name is what
                            ' ValidateOutputName and IsPrenticeName receive.
                            If OutFcName.Contains(";") Then
                                OutFcName = PathNormalizer.GetTextBeforeSemicolon(OutFcName)

                            End If

                            ' ValidateOutputName's result picks the field set: an empty result
                            ' skips the schema work entirely, one resource string adds linear
                            ' fields, two others add Prentice fields, and any other result is
                            ' reported as an error on the output parameter.
                            Dim strNewName As String = FieldHelper.ValidateOutputName(OutFcName)
                            If Not strNewName = String.Empty Then

                                Dim pInputParam As IGPParameter
                                Dim pInputGPValue As IGPValue
                                pInputParam = CType(paramValues.Element(0), IGPParameter)
                                pInputGPValue = gpUtilities.UnpackGPValue(pInputParam)
                                Dim InputFc As IDETable = gpUtilities.DecodeDETable(pInputGPValue)
                                ' If the input cannot be decoded as a table, validation stops here
                                ' and returns the messages gathered so far, leaving the output
                                ' schema undescribed.
                                If (InputFc Is Nothing) Then
                                    Return pOutputMSG
                                End If

                                'add all fields of the input layer to the output
                                Dim pInputFC As IDEFeatureClass = CType(InputFc, IDEFeatureClass)

                                Dim pInputFieldsEdit As IFieldsEdit = CType(InputFc.Fields, IFieldsEdit)
                                Dim pFieldsClone As IClone = CType(pInputFieldsEdit, IClone)
                                ' Fields are cloned so that adding output fields never changes the
                                ' input feature class's own field collection.
                                Dim pOutputFieldsEdit As IFieldsEdit = CType(pFieldsClone.Clone(), IFieldsEdit)

                                Dim pOutputFields As IFields = Nothing
                                If strNewName = ResourceLoader.GetString(62093) Then
                                    pOutputFields = FieldHelper.AddLinearFields(CType(pOutputFieldsEdit, IFields), Nothing)
                                ElseIf strNewName = ResourceLoader.GetString(66182) Or strNewName = ResourceLoader.GetString(62112) Then

                                    Dim IsValidUnit As Boolean = True
                                    ' IsPrenticeName sets IsValidUnit by reference; only a name it
                                    ' recognises together with an invalid unit produces the error,
                                    ' while an unrecognised name still gets the Prentice fields.
                                    If FieldHelper.IsPrenticeName(OutFcName, IsValidUnit) Then
                                        If Not IsValidUnit Then
                                            ' ReplaceError with severity 2 turns the output
                                            ' parameter's message into an error, and the early
                                            ' return skips the checks on distance and offset.
                                            pOutputMSG.ReplaceError(i, 2, pParamInfo.DisplayName + ResourceLoader.GetString(155214))
                                            Return pOutputMSG
                                        End If
                                    End If
                                    pOutputFields = FieldHelper.AddPrenticeFields(CType(pOutputFieldsEdit, IFields))
                                Else
                                    pOutputMSG.ReplaceError(i, 2, pParamInfo.DisplayName + ResourceLoader.GetString(155366))
                                    Return pOutputMSG
                                End If
                                Dim pFieldsEditTemp As IFieldEdit
                                Dim FieldIndex As Long

                                ' If the helper returned Nothing, the cloned input fields are used
                                ' as they are.
                                If pOutputFields IsNot Nothing Then
                                    pOutputFieldsEdit = CType(pOutputFields, IFieldsEdit)
                                End If


                                ' Each of the three result fields is added only when FindField
                                ' reports -1, so a field of the same name from the input or the
                                ' helper is kept with its own type instead of being duplicated; if
                                ' the input already has distance_from as text, it stays text.
                                FieldIndex = pOutputFieldsEdit.FindField("distance_along")
                                If FieldIndex = -1 Then
                                    pFieldsEditTemp = New Field
                                    pFieldsEditTemp.Name_2 = "distance_along"
                                    ' distance_along is an integer field, while distance_from and
                                    ' offset_at are doubles.
                                    pFieldsEditTemp.Type_2 = esriFieldType.esriFieldTypeInteger
                                    pOutputFieldsEdit.AddField(CType(pFieldsEditTemp, IField))
                                End If

                                FieldIndex = pOutputFieldsEdit.FindField("distance_from")

                                If FieldIndex = -1 Then
                                    pFieldsEditTemp = New Field
                                    pFieldsEditTemp.Name_2 = "distance_from"
                                    pFieldsEditTemp.Type_2 = esriFieldType.esriFieldTypeDouble
                                    pOutputFieldsEdit.AddField(CType(pFieldsEditTemp, IField))
                                End If


                                FieldIndex = pOutputFieldsEdit.FindField("offset_at")
                                If FieldIndex = -1 Then
                                    pFieldsEditTemp = New Field
                                    pFieldsEditTemp.Name_2 = "offset_at"
                                    pFieldsEditTemp.Type_2 = esriFieldType.esriFieldTypeDouble

                                    pOutputFieldsEdit.AddField(CType(pFieldsEditTemp, IField))
                                End If

                                ' Create new derived value
                                pFieldsClone = CType(pInputFeatureLayer, IClone)
                                ' The derived value is a clone of the output parameter's current
                                ' value, so the name the user chose is kept while shape type and
                                ' fields are replaced.
                                Dim InputValue As IGPValue = CType(pFieldsClone.Clone(), IGPValue)
                                ' Set properties of the derived value
                                Dim pOutPoints As IDEFeatureClass = CType(InputValue, IDEFeatureClass)
                                ' The output is always described as points, whatever the input's
                                ' geometry.
                                pOutPoints.ShapeType = esriGeometryType.esriGeometryPoint
                                InputFc = CType(pOutPoints, IDETable)
                                InputFc.Fields = CType(pOutputFieldsEdit, IFields)

                                InputValue = CType(InputFc, IGPValue)

                                ' Packing the value back into the output parameter lets the
                                ' framework see the output's point shape and fields before Execute
                                ' runs.
                                gpUtilities.PackGPValue(InputValue, pGPParameter)
                            End If
                        ElseIf i = 2 Then ' check Distance positive
                            ' Distance must be zero or more, so -5 is flagged. Text that CDbl
                            ' cannot convert raises an exception, which the Catch below reports as
                            ' a general validation problem.
                            If CDbl(pInputFeatureLayer.GetAsText()) < 0 Then
                                pOutputMSG.ReplaceError(i, 2, pParamInfo.DisplayName + " must be >= 0 ")
                            End If
                        ElseIf i = 3 Then

                        ElseIf i = 4 Then ' check Offset positive
                            ' The same rule applies to the optional offset; only a present value
                            ' reaches this check, because empty values are skipped above.
                            If CDbl(pInputFeatureLayer.GetAsText()) < 0 Then
                                pOutputMSG.ReplaceError(i, 2, pParamInfo.DisplayName + " must be >= 0 ")
                            End If

                        End If


                    End If
                Next
                Return pOutputMSG
            Catch ex As Exception
                ' Err.Description carries the exception text into the message, and any
                ' per-parameter messages gathered before the failure are returned with it.
                pOutputMSG.AddError(2, "Problem in the Validation part:" + Err.Description + " Please confirm input and run again!")
                Return pOutputMSG
            End Try

        End Function

        ''' <summary>
        ''' Reads the five values by index, unpacking model variables, resolves the input layer to
        ''' its feature class, decides on overwrite, normalises distance and offset, checks the
        ''' licence, then builds the output. Each early return before the progress dialog opens
        ''' leaves nothing to close.
        ''' </summary>
        Public Sub Execute(ByVal paramValues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            'Begin Execute
            Dim MinOffset As Double
            Dim Distance As Double
            Dim RouteFC As IFeatureClass = Nothing
            Dim OutPointsFC As IFeatureClass
            Dim pParam As IGPParameter
            Dim DistUnits As String

            Dim bProgressOpen As Boolean = False
            Try
                'define paramValues
                Me.pInputParameterInfoArray = paramValues

                ' Set Input Layers
                pParam = CType(Me.pInputParameterInfoArray.Element(0), IGPParameter)
                Me.pInputFeatureLayer = pParam.Value


                ' in some cases we can attempt to get a variable's value
                If TypeOf Me.pInputFeatureLayer Is IGPVariable Then
                    ' A value given as a geoprocessing variable is unpacked to the value it holds;
                    ' the same pattern repeats for every parameter below.
                    Me.pInputFeatureLayer = gpUtilities.UnpackGPValue(Me.pInputFeatureLayer)
                End If
                ' DecodeFeatureLayer fills RouteFC by reference with the feature class behind the
                ' input layer, and that feature class is what OutputBuilder receives.
                gpUtilities.DecodeFeatureLayer(Me.pInputFeatureLayer, RouteFC, Nothing)


                ' set Output File Name
                pParam = CType(Me.pInputParameterInfoArray.Element(1), IGPParameter)
                Me.pInputFeatureLayer = pParam.Value
                If TypeOf Me.pInputFeatureLayer Is IGPVariable Then
                    Me.pInputFeatureLayer = gpUtilities.UnpackGPValue(Me.pInputFeatureLayer)
                End If

                Dim OutPointFCName As String = Me.pInputFeatureLayer.GetAsText()
                ' The environment manager is cast to IGeoProcessorSettings to read the user's
                ' overwrite setting.
                Dim gpset As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

                Dim pOutVal As IGPValue = Nothing
                ' An existing output is only remembered here, not deleted; deletion waits until
                ' both licence checks have passed, so a run that stops at those checks leaves the
                ' existing data untouched. Without the overwrite setting, the run ends with an
                ' error.
                If gpUtilities.Exists(Me.pInputFeatureLayer) = True Then
                    If gpset.OverwriteOutput = True Then
                        pOutVal = Me.pInputFeatureLayer
                    Else

                        message.AddError(2, OutPointFCName + " exists already, cannot overwrite it!")
                        Return


                    End If
                End If


                pParam = CType(Me.pInputParameterInfoArray.Element(2), IGPParameter)
                Me.pInputFeatureLayer = pParam.Value

                If TypeOf Me.pInputFeatureLayer Is IGPVariable Then
                    Me.pInputFeatureLayer = gpUtilities.UnpackGPValue(Me.pInputFeatureLayer)
                End If

                ' Distance becomes 0 for an empty value, for non-numeric text or for any value at
                ' or below zero; "25" gives 25, while "-3" and "abc" both give 0.
                If Me.pInputFeatureLayer.IsEmpty = False Then
                    If (IsNumeric(Me.pInputFeatureLayer.GetAsText)) Then
                        Distance = CDbl(Me.pInputFeatureLayer.GetAsText())
                        If Distance <= 0 Then
                            Distance = 0
                        ElseIf MinOffset >= 1 Then
                            Distance = 1
                        End If

                    Else
                        Distance = 0
                    End If
                Else
                    Distance = 0
                End If

                pParam = CType(Me.pInputParameterInfoArray.Element(3), IGPParameter)
                Me.pInputFeatureLayer = pParam.Value

                If TypeOf Me.pInputFeatureLayer Is IGPVariable Then
                    Me.pInputFeatureLayer = gpUtilities.UnpackGPValue(Me.pInputFeatureLayer)
                End If
                ' The units text is passed through unchanged; the coded-value domain in
                ' ParameterInfo limits it to the three listed strings.
                DistUnits = Me.pInputFeatureLayer.GetAsText
                pParam = CType(Me.pInputParameterInfoArray.Element(4), IGPParameter)
                Me.pInputFeatureLayer = pParam.Value

                If TypeOf Me.pInputFeatureLayer Is IGPVariable Then
                    Me.pInputFeatureLayer = gpUtilities.UnpackGPValue(Me.pInputFeatureLayer)
                End If
                ' Offset follows Distance for empty or non-numeric input, giving 0, but a negative
                ' number is kept as read, so "-2" stays -2; only Validate rejects negatives.
                If Me.pInputFeatureLayer.IsEmpty = False Then
                    If (IsNumeric(Me.pInputFeatureLayer.GetAsText)) Then
                        MinOffset = CDbl(Me.pInputFeatureLayer.GetAsText)
                    Else
                        MinOffset = 0
                    End If

                Else
                    MinOffset = 0

                End If


                ' The run stops unless twice LookupTables.Offsets(5) plus Offsets(2) plus
                ' Offsets(9) equals exactly 10; this check and the licence check below report
                ' through NativeMethods.ReportError, not through the geoprocessing messages.
                If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                    NativeMethods.ReportError(ResourceLoader.GetString(148))
                    Return

                Else

                    ' A second licence check, separate from IsLicensed, runs on every execution;
                    ' failing it ends the run before any existing output is deleted.
                    If KeyTable.CheckLicence(KeyTable.ReturnLicence()) = False Then
                        NativeMethods.ReportError(ResourceLoader.GetString(148))
                        Return
                    End If

                    If pOutVal IsNot Nothing Then
                        message.AddWarning(OutPointFCName + " exists, overwriting it!")
                        ' The existing output is deleted only at this point, after all checks,
                        ' just before the new one is built under the same name.
                        gpUtilities.Delete(pOutVal)
                    End If

                    ' Init variables
                    Dim MessageHead As String
                    Dim FeatName As String

                    ' MessageHead is appended after the tool's display name in the failure
                    ' message.
                    MessageHead = ResourceLoader.GetString(155425)

                    FeatName = DisplayName
                    Dim GetControl As Boolean = DialogHelper.ChangeControlState(ResourceLoader.GetString(155480), FeatName, True)
                    ' bProgressOpen tells the Catch block that the dialog was opened and must be
                    ' given its closing call.
                    bProgressOpen = True
                    ' GetPointsAlongLinesFC receives the decoded input feature class, the output
                    ' name, the normalised distance, the units text and the offset; a Nothing
                    ' result is treated as failure.
                    OutPointsFC = OutputBuilder.GetPointsAlongLinesFC(RouteFC, OutPointFCName, Distance, DistUnits, MinOffset)
                    If OutPointsFC Is Nothing Then
                        ' On failure, the error goes to the geoprocessing messages, and the dialog
                        ' is then updated with another resource string and given the OpenElement
                        ' call with False, the same pair of calls used on success.
                        message.AddError(2, ResourceLoader.GetString(153836) + FeatName + MessageHead)
                        DialogHelper.ChangeControlState(ResourceLoader.GetString(54021), FeatName, True)
                        DialogHelper.ChangeControlState("OpenElement", "", False)
                        Return
                    Else
                        DialogHelper.ChangeControlState(ResourceLoader.GetString(54127), FeatName, True)

                        DialogHelper.ChangeControlState("OpenElement", "", False)
                    End If


                End If


            Catch
                ' Any exception is reported with its Err.Description, and the OpenElement call is
                ' made only if the dialog was opened.
                message.AddError(2, ResourceLoader.GetString(174284) + Err.Description)
                If bProgressOpen Then DialogHelper.ChangeControlState("OpenElement", "", False)

            Finally
                ' Finally runs on every exit, including the early returns, so the values array
                ' stored at the start of Execute never outlives this run.
                pInputParameterInfoArray = Nothing
            End Try
        End Sub
#End Region
    End Class
End Namespace
