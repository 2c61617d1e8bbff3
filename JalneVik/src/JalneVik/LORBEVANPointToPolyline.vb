' Implements a geoprocessing tool that builds an output polyline feature class from an input point
' layer. Points are grouped by up to three chosen columns and ordered by optional order and sort
' columns. ParameterInfo defines seven parameters, and Validate and Execute both read them by
' position: 0 input, 1 output, 2 to 4 grouping columns, 5 order, 6 sort. Reordering the
' definitions therefore breaks both methods. Validate runs the standard checks and then derives
' the output schema from the input point table, packing a polyline description back into the
' output parameter. Execute unpacks the values, handles an existing output according to the
' overwrite setting, runs a registration check and passes everything to
' FeatureClassBuilder2.PointToLine, logging start and end through DialogHelper.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik

''' <summary>
''' Acts as both the geoprocessing function and its background-capability provider. Between
''' framework calls the class keeps only the cached definitions, the utilities object and a scratch
''' value.
''' </summary>
Public Class LORBEVANPointToPolyline
    Implements IGPFunction
    Implements IGPToolBackground
    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value. Validate and Execute both
    ''' overwrite it at each step, so it carries no meaning from one call to the next.
    ''' </summary>
    Private pValue As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, filled on the first Validate call and reused
    ''' afterwards. They serve as the reference list for InternalValidate and as the source of
    ''' display names in error messages.
    ''' </summary>
    Private pParameters As IArray
    ''' <summary>
    ''' One utilities instance serves every unpack, decode, existence check, pack and delete in this
    ''' class.
    ''' </summary>
    Private m_pUtilities As GPUtilities = New GPUtilitiesClass
#Region "IGPToolBackground Members"
    ''' <summary>
    ''' The getter defers to NativeMethods.IsInBackground, and the setter discards its value, so
    ''' callers cannot change the answer.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsInBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

#End Region
   
#Region "IGPFunction Members"
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute reuses this same text as the tool name in its log entries.
            Return ResourceLoader.GetString(9637)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.GetToolFullName(3), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1032
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain concatenation: no separator is inserted between the application directory path
            ' and the resource-supplied name.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(162419)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2130)
        End Get
    End Property


    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Whether the tool is available rests entirely on KeyTable.IsLicenseAvailable.
        Return KeyTable.IsLicenseAvailable()
    End Function

    ''' <summary>
    ''' Builds a fresh array of seven parameter definitions on every read. Their order fixes the
    ''' indexes that Validate and Execute use.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pUID As UID = New UID

            Try
                ' All five field parameters below share this UID as their control, so its value is
                ' set before any of them is built. If this or any later step throws, the Catch
                ' returns Nothing rather than a partial list.
                pUID.Value = ResourceLoader.GetString(152444)
                Dim pArray As IArray = New ArrayClass
                Dim pParameter As IGPParameterEdit

                'Input Point FC
                pParameter = New GPParameterClass
                Dim pFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Only point geometry is accepted as input.
                pFCDomain.AddType(esriGeometryType.esriGeometryPoint)
                With pParameter
                    .DataType = New GPFeatureLayerTypeClass
                    .Domain = CType(pFCDomain, IGPDomain)
                    .Value = New GPFeatureLayerClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input Point Feature Class"
                    .Name = "in_Point"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pArray.Add(pParameter)

                'Output Polyline Fc
                pParameter = New GPParameterClass
                With pParameter
                    ' The output is described as a DE feature class so that Validate can replace
                    ' its schema, geometry type and Z/M flags before the run.
                    .DataType = New DEFeatureClassTypeClass
                    .Value = CType(New DEFeatureClass, IGPValue)
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output Feature Class"
                    .Enabled = True
                    .Name = "out_Polyline"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pArray.Add(pParameter)

                'Line Grouping Column 1
                pParameter = New GPParameterClass
                pParameter.DataType = New FieldTypeClass
                ' Grouping column 1 accepts numeric and string fields but not geometry, the
                ' reverse of columns 2 and 3, which accept geometry but not string.
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomainClass
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)


                With pParameter
                    .Domain = CType(pFieldDomain, IGPDomain)
                    .Value = New FieldClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Line Grouping Column 1"
                    .Enabled = True
                    ' Ties the field choices to the fields of in_Point, so the list follows
                    ' whatever input layer is chosen.
                    .AddDependency("in_Point")
                    .Name = "line_Field"
                    ' Only grouping column 1 is required; the remaining columns can be left empty.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = pUID
                End With
                pArray.Add(pParameter)

                'Line Grouping Column 2
                pParameter = New GPParameterClass
                pParameter.DataType = New FieldTypeClass
                pFieldDomain = New GPFieldDomainClass
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                ' Allowing a geometry field here pairs with Execute, which swaps a chosen geometry
                ' field's name for a fixed resource string before calling PointToLine.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeGeometry)

                With pParameter
                    .Domain = CType(pFieldDomain, IGPDomain)
                    .Value = New FieldClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Line Grouping Column 2"
                    .Enabled = True
                    .AddDependency("in_Point")
                    .Name = "line_Field2"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = pUID
                End With
                pArray.Add(pParameter)

                'Line Grouping Column 3
                pParameter = New GPParameterClass
                pParameter.DataType = New FieldTypeClass
                pFieldDomain = New GPFieldDomainClass
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeGeometry)

                With pParameter
                    .Domain = CType(pFieldDomain, IGPDomain)
                    .Value = New FieldClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Line Grouping Column 3"
                    .Enabled = True
                    .AddDependency("in_Point")
                    .Name = "line_Field3"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = pUID
                End With
                pArray.Add(pParameter)

                'Order Field
                pParameter = New GPParameterClass
                pParameter.DataType = New FieldTypeClass
                ' The order column accepts numeric types only.
                pFieldDomain = New GPFieldDomainClass
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)


                With pParameter
                    .Domain = CType(pFieldDomain, IGPDomain)
                    .Value = New FieldClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Order Column"
                    .Enabled = True
                    .AddDependency("in_Point")
                    .Name = "order_Field"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = pUID
                End With
                pArray.Add(pParameter)

                'Sort Field
                pParameter = New GPParameterClass
                pParameter.DataType = New FieldTypeClass
                pFieldDomain = New GPFieldDomainClass
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)

                With pParameter
                    .Domain = CType(pFieldDomain, IGPDomain)
                    .Value = New FieldClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    ' Unlike the other six parameters, this one takes both its display name and
                    ' its internal name from resources rather than literals.
                    .DisplayName = ResourceLoader.GetString(161990)
                    .Enabled = True
                    .AddDependency("in_Point")
                    .Name = ResourceLoader.GetString(162011)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = pUID
                End With
                pArray.Add(pParameter)


                ParameterInfo = pArray
                Return ParameterInfo

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns a message list aligned by index with the parameters. The only custom work is
    ''' rebuilding the output parameter's schema whenever that parameter has a value.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessagesClass

        Dim pOutFld As IField
        Dim pOutFldEdit As IFieldEdit
        Dim pOutFieldsEdit As IFieldsEdit
        Dim pDETable As IDETable
        Dim pMessage As IGPMessage
        Dim pDEFC As IDEFeatureClass


        Dim strOutputWorkspace As String = String.Empty

        Try
            Call NativeMethods.CloseNorlaTrosAtEnvironment()

            Dim strPointToLineField, strPointToLineField2 As String

            ' ParameterInfo is built once and cached for later calls to Validate. Execute reads
            ' the runtime values from a local array.
            If IsNothing(pParameters) Then pParameters = Me.ParameterInfo

            ' Standard checks run first. The returned messages are indexed per parameter, which
            ' the loop relies on when calling GetMessage and ReplaceError with intParamCount.
            pMessages = m_pUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

            ' Index 3 is grouping column 2 and index 4 is grouping column 3. Their names later
            ' decide HasZ and HasM on the output.
            Dim pParam As IGPParameter = CType(paramvalues.Element(3), IGPParameter)
            Dim pGPValuePointToLineField As IGPValue = m_pUtilities.UnpackGPValue(pParam)

            strPointToLineField = pGPValuePointToLineField.GetAsText()


            pParam = CType(paramvalues.Element(4), IGPParameter)
            Dim pGPValuePointToLineField2 As IGPValue = m_pUtilities.UnpackGPValue(pParam)

            strPointToLineField2 = pGPValuePointToLineField2.GetAsText()


            Dim pParamEdit As IGPParameter

            ' Walks definitions and runtime values in parallel, so paramvalues needs at least as
            ' many elements as pParameters. Parameters whose value is empty are skipped.
            For intParamCount As Integer = 0 To pParameters.Count - 1

                Dim pParameter As IGPParameter = CType(pParameters.Element(intParamCount), IGPParameter)
                Dim pParamValuepParameter As IGPParameter = CType(paramvalues.Element(intParamCount), IGPParameter)
                pValue = m_pUtilities.UnpackGPValue(pParamValuepParameter)
                pMessage = pMessages.GetMessage(intParamCount)

                If Not pValue.IsEmpty() Then


                    If intParamCount = 0 Then

                        If (m_pUtilities.Exists(pValue)) Then

                            Dim pInputPath As String = (pValue.GetAsText())

                            If pInputPath.Contains("\") Then
                                pInputPath = PathNormalizer.GetFileName(pInputPath)
                            End If
                        End If

                    ElseIf intParamCount = 1 Then

                        ' The text goes through PathNormalizer.GetFileName only when it contains a
                        ' backslash, so a bare name reaches GetFileType unchanged.
                        Dim strInFC As String = pValue.GetAsText()
                        If strInFC.Contains("\") Then
                            strInFC = PathNormalizer.GetFileName(strInFC)
                        End If

                        Dim strOutType As String = FieldHelper.GetFileType(strInFC)

                        ' When GetFileType yields an empty string, the output stays as the user
                        ' set it and no message is added for it.
                        If Not strOutType = String.Empty Then
                            pParamEdit = CType(paramvalues.Element(0), IGPParameter)
                            Dim pInputPointValue As IGPValue = m_pUtilities.UnpackGPValue(pParamEdit)

                            ' The schema is taken from the input point table at index 0. If that
                            ' table cannot be decoded, validation stops here and returns the
                            ' messages gathered so far.
                            pDETable = m_pUtilities.DecodeDETable(pInputPointValue)
                            If pDETable Is Nothing Then
                                GoTo ExitSub
                            End If

                            pDEFC = CType(pDETable, IDEFeatureClass)
                            Dim pOutFieldsClone As IClone
                            ' The fields are cloned before editing, so adding the ID field below
                            ' works on a separate field set rather than the input table's own.
                            pOutFieldsEdit = CType(pDETable.Fields, IFieldsEdit)
                            pOutFieldsClone = CType(pOutFieldsEdit, IClone)
                            pOutFieldsEdit = CType(pOutFieldsClone.Clone, IFieldsEdit)
                            ' Both names are looked up in the cloned input fields before
                            ' GetShapeFields or GetLineFields can replace them; a result of -1
                            ' means the name is not an input field.
                            Dim intToLineFieldIndex As Integer = pOutFieldsEdit.FindField(strPointToLineField)
                            Dim intPointOrderFieldIndex As Integer = pOutFieldsEdit.FindField(strPointToLineField2)


                            Dim pFields As IFields = Nothing

                            ' The output type selects the field builder. One resource value uses
                            ' GetShapeFields and two others use GetLineFields. Any other value
                            ' becomes an error on the output parameter and ends validation.
                            If strOutType = ResourceLoader.GetString(62093) Then
                                pFields = FieldHelper.GetShapeFields(CType(pOutFieldsEdit, IFields), Nothing)
                            ElseIf strOutType = ResourceLoader.GetString(66182) Or strOutType = ResourceLoader.GetString(62112) Then
                                Dim bRetVal As Boolean = True
                                ' ReplaceFileString reports through its ByRef flag. An error is
                                ' raised only when the call returns True and has also set the flag
                                ' to False.
                                If FieldHelper.ReplaceFileString(strInFC, bRetVal) Then
                                    If bRetVal = False Then
                                        pMessages.ReplaceError(intParamCount, 2, pParameter.DisplayName + " creation configuration file is corrupted. Recreate the output feature class by branching from EasyToolbox library.")
                                        GoTo ExitSub
                                    End If
                                End If
                                pFields = FieldHelper.GetLineFields(CType(pOutFieldsEdit, IFields))
                            Else
                                pMessages.ReplaceError(intParamCount, 2, pParameter.DisplayName + " lacks Out Feature Type. Recreate the output feature class by branching from EasyToolbox library.")
                                GoTo ExitSub
                            End If

                            ' If the chosen builder returns Nothing, the cloned input fields are
                            ' kept as the output schema.
                            If Not (pFields Is Nothing) Then
                                pOutFieldsEdit = CType(pFields, IFieldsEdit)
                            End If

                            Dim lRetIdFldIndex As Long

                            ' Ensures a field named by resource 64580 exists, adding it as an
                            ' integer field only when absent. This keeps repeated validations from
                            ' adding duplicates.
                            lRetIdFldIndex = pOutFieldsEdit.FindField(ResourceLoader.GetString(64580))
                            If lRetIdFldIndex = -1 Then

                                pOutFldEdit = New Field
                                pOutFldEdit.Name = ResourceLoader.GetString(64580)
                                pOutFldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pOutFieldsEdit.AddField(CType(pOutFldEdit, IField))
                            End If

                            ' The output value itself is cloned and configured as a polyline class
                            ' with the edited fields, so the output parameter describes the schema
                            ' PointToLine is expected to produce.
                            pOutFieldsClone = CType(pValue, IClone)
                            Dim pData As IGPValue = CType(pOutFieldsClone.Clone(), IGPValue)
                            Dim pDETConfigured As IDEFeatureClass = CType(pData, IDEFeatureClass)
                            pDETConfigured.ShapeType = esriGeometryType.esriGeometryPolyline
                            ' Z follows whether grouping column 2 names an input field, and M
                            ' follows column 3. For example, column 2 set to an existing field and
                            ' column 3 naming no input field gives HasZ True and HasM False.
                            If Not intToLineFieldIndex = -1 Then
                                pDETConfigured.HasZ = True
                            Else
                                pDETConfigured.HasZ = False
                            End If
                            If Not intPointOrderFieldIndex = -1 Then
                                pDETConfigured.HasM = True
                            Else
                                pDETConfigured.HasM = False
                            End If

                            pDETable = CType(pDETConfigured, IDETable)
                            pDETable.Fields = pOutFieldsEdit
                            pData = CType(pDETable, IGPValue)
                            ' Writes the configured copy back into the runtime array at the
                            ' output's index. Without this step the changes would stay on a local
                            ' object.
                            Call m_pUtilities.PackGPValue(pData, paramvalues.Element(intParamCount))

                        End If

                    ElseIf intParamCount = 2 Then

                    ElseIf intParamCount = 3 Then

                    ElseIf intParamCount = 4 Then

                    ElseIf intParamCount = 5 Then

                    ElseIf intParamCount = 6 Then

                    End If

                End If
            Next intParamCount
' Every early exit jumps here, so the caller still receives the message list, including any error
' placed by ReplaceError.
ExitSub:
            Validate = pMessages

            Return Validate

        Catch ex As Exception
            ' Any exception ends validation with a general error appended to whatever
            ' InternalValidate already reported.
            pMessages.AddError(2, "Error validating points to polyline parameter: " & Err.Description & ResourceLoader.GetString(153523))
            Return pMessages
        End Try


    End Function
#End Region

    ''' <summary>
    ''' Reads the seven values by position, handles an existing output, then delegates the whole
    ''' conversion to FeatureClassBuilder2.PointToLine. Failures are reported through message rather
    ''' than thrown.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFC As IFeatureClass = Nothing
        Dim pOutputFC As IFeatureClass
        Dim strPointToLineField As String = String.Empty
        Dim pSortFld As String

        Dim bProgressOpen As Boolean = False
        Try
            ' This local array shadows the cached field, so Execute works only from the values
            ' passed in.
            Dim pParameters As IArray = paramvalues

            Dim strOutputToleranceFC As String
            Dim strPointLineFieldOrder As String
            Dim strPointToLineField2 As String


            Dim pParam As IGPParameter = CType(pParameters.Element(0), IGPParameter)
            pValue = pParam.Value

            ' Values bound to model variables are unpacked, and plain values are used directly.
            ' The same pattern repeats for every parameter below.
            If TypeOf pValue Is IGPVariable Then
                pValue = m_pUtilities.UnpackGPValue(pValue)
            End If

            ' Fills pInputFC through its ByRef argument.
            Call m_pUtilities.DecodeFeatureLayer(pValue, pInputFC, Nothing)


            'Output FC
            pParam = CType(pParameters.Element(1), IGPParameter)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_pUtilities.UnpackGPValue(pValue)
            End If

            ' The output path text is used both in overwrite messages and as the destination
            ' passed to PointToLine.
            strOutputToleranceFC = pValue.GetAsText()

            Dim pGeoProcessorSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here and is deleted later, after the
            ' registration checks, so a run that stops at those checks leaves it in place. Without
            ' overwrite permission the run ends with an error instead.
            If (m_pUtilities.Exists(pValue) = True) Then 'overwrite check
                If pGeoProcessorSettings.OverwriteOutput = True Then
                    pOutVal = pValue
                Else
                    message.AddError(2, strOutputToleranceFC + " FC already exists - cannot overwrite")
                    Exit Sub
                End If
            End If

            pParam = CType(pParameters.Element(2), IGPParameter)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_pUtilities.UnpackGPValue(pValue)
            End If

            strPointToLineField = pValue.GetAsText()


            pParam = CType(pParameters.Element(3), IGPParameter)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_pUtilities.UnpackGPValue(pValue)
            End If

            Dim strInputFCGroupingField As String = pValue.GetAsText()

            ' If grouping column 2 names a geometry field, a fixed resource name is passed instead
            ' of the field name. A name not found in the input (index -1) is passed unchanged.
            Dim intGroupingField As Integer = pInputFC.FindField(strInputFCGroupingField)
            If Not intGroupingField = -1 Then
                Dim pGroupingField As IField = pInputFC.Fields.Field(intGroupingField)
                If pGroupingField.Type = esriFieldType.esriFieldTypeGeometry Then
                    strInputFCGroupingField = ResourceLoader.GetString(84061)
                End If
            End If


            pParam = CType(pParameters.Element(4), IGPParameter)
            pValue = pParam.Value

            If TypeOf pValue Is IGPVariable Then
                pValue = m_pUtilities.UnpackGPValue(pValue)
            End If

            strPointToLineField2 = pValue.GetAsText()
            ' Grouping column 3 gets the same geometry-field substitution as column 2.
            Dim intInputFCGroupingField2 As Integer = pInputFC.FindField(strPointToLineField2)
            If Not intInputFCGroupingField2 = -1 Then
                Dim pInputFCGroupingField2 As IField = pInputFC.Fields.Field(intInputFCGroupingField2)
                If pInputFCGroupingField2.Type = esriFieldType.esriFieldTypeGeometry Then
                    strPointToLineField2 = ResourceLoader.GetString(84061)
                End If
            End If

            pParam = CType(pParameters.Element(5), IGPParameter)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_pUtilities.UnpackGPValue(pValue)
            End If

            'Order field
            strPointLineFieldOrder = pValue.GetAsText

            'Sort field
            pParam = CType(pParameters.Element(6), IGPParameter)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_pUtilities.UnpackGPValue(pValue)
            End If

            pSortFld = pValue.GetAsText


            ' Both checks run after all parameters are read but before anything is deleted or
            ' created. Either failure sends the same unregistered message and ends the run without
            ' adding anything to message.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                NativeMethods.SendUnregisteredMsg(ResourceLoader.GetString(148))
                Exit Sub
            ElseIf Not (KeyTable.CheckPassword(KeyTable.GetPassword())) Then
                NativeMethods.SendUnregisteredMsg(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(strOutputToleranceFC + " FC already exists - overwriting FC")
                Call m_pUtilities.Delete(pOutVal)
            End If

            ' The title and tool name are written to the application log first. bProgressOpen
            ' records that this opening entry exists, so the Catch knows to write the closing one.
            Dim sToolName As String = Me.DisplayName
            Dim strMsgTitle As String = "Point To Line"
            Dim bShowMessage As Boolean = True
            Call DialogHelper.WriteAppLogMessage(strMsgTitle, sToolName, bShowMessage)
            bProgressOpen = True

            ' The argument order differs from the parameter order: line_Field, then the order
            ' column, a resource value, grouping columns 2 and 3, and finally the sort column.
            pOutputFC = FeatureClassBuilder2.PointToLine(pInputFC, strOutputToleranceFC, strPointToLineField, strPointLineFieldOrder, ResourceLoader.GetString(9338), strInputFCGroupingField, strPointToLineField2, pSortFld)

            ' A Nothing result is the builder's failure signal. Both outcomes write the title
            ' entry again and then a closing entry under resource 54036 with empty text and
            ' showMessage False.
            If pOutputFC Is Nothing Then
                message.AddError(2, "Error - " + sToolName + " has failed!")

                strMsgTitle = "Point To Line"
                bShowMessage = True
                Call DialogHelper.WriteAppLogMessage(strMsgTitle, sToolName, bShowMessage)
                strMsgTitle = ResourceLoader.GetString(54036)
                Dim sEmpty As String = ""
                bShowMessage = False
                Call DialogHelper.WriteAppLogMessage(strMsgTitle, sEmpty, bShowMessage)
                Exit Sub
            Else

                Dim sMsgTitle As String = "Point To Line"
                bShowMessage = True
                Call DialogHelper.WriteAppLogMessage(sMsgTitle, sToolName, bShowMessage)
                sMsgTitle = ResourceLoader.GetString(54036)
                Dim sOperation As String = ""
                bShowMessage = False
                Call DialogHelper.WriteAppLogMessage(sMsgTitle, sOperation, bShowMessage)

            End If

        Catch
            ' Any exception adds an error carrying Err.Description. The closing log entry is
            ' written only if the opening one was.
            message.AddError(2, "Error executing buffer by time or distance: " & Err.Description)
            If bProgressOpen Then Call DialogHelper.WriteAppLogMessage(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

End Class
End Namespace
