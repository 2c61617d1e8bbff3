' A geoprocessing tool that takes two polygon layers and a table of chosen fields, and creates a
' new polygon feature class through App.FeatureMerger.TransferAttributes. ParameterInfo fixes four
' parameters by position: 0 input layer, 1 area layer, 2 output feature class, 3 field/operator
' table. Validate and Execute both index paramvalues by those positions. Validate checks that the
' two layers share a spatial reference and rebuilds the output's field schema from both layers.
' Execute reads the same positions, handles an existing output, runs licence checks and writes log
' entries around the transfer. m_dFieldOperator is reused as scratch for each unpacked value in
' both methods.
Imports System.IO
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Namespace JalneVik
''' <summary>
''' The geoprocessing host drives this class through IGPFunction: it reads ParameterInfo for the
''' dialog, calls Validate as values change, and then calls Execute with the same parameter array
''' layout.
''' </summary>
Public Class LORBEVANTransferAttributes
    Implements IGPFunction, IGPToolBackground

#Region "IGPFunction Interface Members"
    ''' <summary>
    ''' Scratch holder for whichever parameter value is being examined; every use reassigns it
    ''' first, so no value carries meaning between calls.
    ''' </summary>
    Private m_dFieldOperator As IGPValue
    ''' <summary>
    ''' Parameter definitions are cached on the first Validate call so the array is not rebuilt each
    ''' time; Execute reads the passed values directly and never uses this.
    ''' </summary>
    Private m_pParamInfo As IArray
    ''' <summary>
    ''' One GPUtilities instance serves every unpack, pack, decode, existence and delete call in
    ''' this class.
    ''' </summary>
    Private m_pGPUtil As GPUtilities = New GPUtilitiesClass

#Region "IGPToolBackground Interface Members"
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' Background permission comes from App.NativeMethods; the setter below ignores
            ' assigned values, so the host cannot change this setting.
            Return App.NativeMethods.AllowBackground()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#End Region


    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return App.ResourceLoader.GetString(17451)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return App.NameFactory.CreateName(40)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1148
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined directly with a stored relative
            ' name; no separator is inserted, so the stored string must supply it.
            Return App.AppServices.ApplicationInstance.Info.DirectoryPath & App.ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return App.ResourceLoader.GetString(178413)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return App.ResourceLoader.GetString(3234)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the host to use its default tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is delegated entirely to App.KeyTable.
        Return App.KeyTable.HasLicense()
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            ' This UID becomes the ControlCLSID of the fourth parameter; the per-column control
            ' UID is built separately further down.
            Dim spatialRelationshipCLSID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            ' Any failure while building the definitions returns Nothing instead of a partial
            ' array.
            Try
                CType(spatialRelationshipCLSID, ESRI.ArcGIS.esriSystem.IUID).Value = App.ResourceLoader.GetString(158667)

                'Get Parameter info
                Dim pParamArr As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim pParam As IGPParameterEdit
                Dim pFeaClassDom As IGPFeatureClassDomain

                'Input Features
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pFeaClassDom = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' Only polygon feature layers are accepted for the first input.
                pFeaClassDom.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                pParam.Domain = CType(pFeaClassDom, IGPDomain)
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = App.ResourceLoader.GetString(167102)
                pParam.Enabled = True
                pParam.Name = App.ResourceLoader.GetString(167131)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The order of Add calls sets the indexes 0 to 3 that Validate and Execute
                ' hard-code, so reordering here breaks both.
                pParamArr.Add(pParam)

                'Input Area features
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pFeaClassDom = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                pFeaClassDom.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                pParam.Domain = CType(pFeaClassDom, IGPDomain)
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = App.ResourceLoader.GetString(178468)
                pParam.Enabled = True
                ' This name is also passed to AddDependency on the field table, so the table's
                ' field choices come from this second layer.
                pParam.Name = App.ResourceLoader.GetString(167189)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pParam)

                'Output polygon feature class
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output starts as an empty feature class data element; Validate later fills
                ' in its shape type and fields.
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = App.ResourceLoader.GetString(154003)
                pParam.Enabled = True
                pParam.Name = App.ResourceLoader.GetString(154044)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pParam)
                Dim pFieldDom As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain

                ' Fourth parameter: a two-column value table that pairs a source field with an
                ' operator string.
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Set the control CLSID for the value table parameter.
                Dim valueTableControlClsid As New ESRI.ArcGIS.esriSystem.UIDClass()
                valueTableControlClsid.Value = App.ResourceLoader.GetString(152444)

                ' Create and populate the domain for field type.
                ' Create an array of field types to use as filters in the value list domain.
                Dim pCodedValueDomain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
                ' Each code uses the same text as its name and its value; the third code is also
                ' the default that Validate writes into empty or non-numeric rows.
                pCodedValueDomain.AddStringCode(App.ResourceLoader.GetString(104075), App.ResourceLoader.GetString(104075))
                pCodedValueDomain.AddStringCode(App.ResourceLoader.GetString(104064), App.ResourceLoader.GetString(104064))
                pCodedValueDomain.AddStringCode(App.ResourceLoader.GetString(102097), App.ResourceLoader.GetString(102097))
                ' This field filter limits the first column to numeric and string fields.
                pFieldDom = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pFieldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pFieldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                pFieldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)


                ' The composite domain applies both the field filter and the operator list to the
                ' table parameter.
                Dim pInCompositeDom As IGPCompositeDomain = New ESRI.ArcGIS.Geoprocessing.GPCompositeDomainClass
                pInCompositeDom.AddDomain(CType(pFieldDom, ESRI.ArcGIS.Geodatabase.IGPDomain))
                pInCompositeDom.AddDomain(CType(pCodedValueDomain, ESRI.ArcGIS.Geodatabase.IGPDomain))


                ' Create the value table.
                Dim pOutputMetadataFieldDataTypes As ESRI.ArcGIS.Geoprocessing.IGPValueTableType
                pOutputMetadataFieldDataTypes = New ESRI.ArcGIS.Geoprocessing.GPValueTableTypeClass
                Dim pFieldDataType As ESRI.ArcGIS.Geodatabase.IGPDataType
                pFieldDataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                ' Column one holds a field and column two a free string, each 10 wide and using
                ' the column control UID.
                pOutputMetadataFieldDataTypes.AddDataType(pFieldDataType, App.ResourceLoader.GetString(75831), 10, valueTableControlClsid)
                Dim pStringDataType As ESRI.ArcGIS.Geodatabase.IGPDataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
                pOutputMetadataFieldDataTypes.AddDataType(pStringDataType, App.ResourceLoader.GetString(178497), 10, valueTableControlClsid)

                pParam.DataType = CType(pOutputMetadataFieldDataTypes, ESRI.ArcGIS.Geodatabase.IGPDataType)
                ' The starting value is an empty table with the same two column types, so it
                ' matches the declared data type.
                Dim pTable As ESRI.ArcGIS.Geoprocessing.IGPValueTable = New ESRI.ArcGIS.Geoprocessing.GPValueTableClass
                pTable.AddDataType(pFieldDataType)
                pTable.AddDataType(pStringDataType)
                pParam.Value = CType(pTable, ESRI.ArcGIS.Geodatabase.IGPValue)
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = App.ResourceLoader.GetString(178528)
                pParam.Enabled = True
                pParam.AddDependency(App.ResourceLoader.GetString(167189))
                pParam.Name = App.ResourceLoader.GetString(178565)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The parameter-level control is the UID set up at the top of this getter, not the
                ' column control UID.
                pParam.ControlCLSID = spatialRelationshipCLSID
                pParam.Domain = CType(pInCompositeDom, IGPDomain)
                pParamArr.Add(pParam)

                'Return parameters
                Return pParamArr

            Catch ex As Exception
                Return Nothing

            End Try

        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim gpMessages As IGPMessages = Nothing
        'Get Parameters
        Dim pBasePointFC As IFeatureClass = Nothing
        Dim pInputPoly As IFeatureClass = Nothing
        Dim pGPParam As IGPParameter
        Dim pOldParam As IGPParameter

        gpMessages = New GPMessagesClass

        Try

            ' The native session is initialised at the start of every validation pass.
            App.NativeMethods.InitializeSession()

            'Initialize and assign output messages to gpMessages
            If Me.m_pParamInfo Is Nothing Then Me.m_pParamInfo = (CType(IGPFunction_ParameterInfo, IArray))
            ' InternalValidate returns one message per parameter in parameter order, so index
            ' pCounter below addresses this parameter's message for ReplaceError and
            ' ReplaceMessage.
            gpMessages = Me.m_pGPUtil.InternalValidate(Me.m_pParamInfo, paramvalues, updateValues, True, envMgr)

            'Get parameters
            For pCounter As Integer = 0 To Me.m_pParamInfo.Count - 1

                ' The cached definition supplies DisplayName for error text, while the live value
                ' comes from paramvalues at the same position.
                pGPParam = CType(Me.m_pParamInfo.Element(pCounter), IGPParameter)
                pOldParam = CType(paramvalues.Element(pCounter), IGPParameter)
                Me.m_dFieldOperator = Me.m_pGPUtil.UnpackGPValue(pOldParam)
                Dim outputMessage As IGPMessage = gpMessages.GetMessage(pCounter)

                ' Unset parameters are skipped entirely, so an empty first layer also means no
                ' spatial reference check for the second.
                If Me.m_dFieldOperator.IsEmpty = False Then

                    ' The loop runs in index order, so parameter 0 is decoded into pInputPoly
                    ' before parameter 1 compares against it.
                    If pCounter = 0 Then
                        '1. Check Input Polygon Feature
                        If Me.m_pGPUtil.Exists(Me.m_dFieldOperator) = True Then

                            Dim InputLayer As String = m_dFieldOperator.GetAsText
                            If InputLayer.Contains(App.ResourceLoader.GetString(53818)) = True Then _
                                InputLayer = App.PathNormalizer.Normalize(InputLayer)
                            ' DecodeFeatureLayer fills pInputPoly by reference; it stays Nothing
                            ' when the layer does not exist.
                            Me.m_pGPUtil.DecodeFeatureLayer(Me.m_dFieldOperator, pInputPoly, Nothing)

                        End If

                    ElseIf pCounter = 1 Then
                        '2. Check Input Area Feature
                        If Me.m_pGPUtil.Exists(Me.m_dFieldOperator) = True Then

                            Dim InputAreaLayer As String = m_dFieldOperator.GetAsText
                            If InputAreaLayer.Contains(App.ResourceLoader.GetString(53818)) = True Then _
                                InputAreaLayer = App.PathNormalizer.Normalize(InputAreaLayer)
                            ' The second layer is decoded into pBasePointFC for the comparison
                            ' below.
                            Me.m_pGPUtil.DecodeFeatureLayer(Me.m_dFieldOperator, pBasePointFC, Nothing)

                            'validate coordinate system of sample and input polygon layer
                            If Not pInputPoly Is Nothing Then

                                Dim pInputDS As IGeoDataset = pInputPoly
                                Dim pInputSpatialRef As ISpatialReference = pInputDS.SpatialReference

                                ' The dataset variable is reused to read the second layer's
                                ' spatial reference.
                                pInputDS = pBasePointFC
                                Dim pOutputSpatialRef As ISpatialReference = pInputDS.SpatialReference

                                If Not App.NativeMethods.SpatialReferencesMatch(pInputSpatialRef, pOutputSpatialRef) Then
                                    ' A mismatch replaces the framework's message for parameter 1
                                    ' with an error of code 2.
                                    gpMessages.ReplaceError(pCounter, 2, App.ResourceLoader.GetString(153277))
                                End If

                            End If

                        End If


                    ElseIf pCounter = 2 Then
                        'Output Polygon check for file geodatabasae
                        Dim OutPutLayer As String = m_dFieldOperator.GetAsText
                        ' Text containing the stored marker substring is passed through the path
                        ' normalizer before further use.
                        If OutPutLayer.Contains(App.ResourceLoader.GetString(53818)) = True Then _
                            OutPutLayer = App.PathNormalizer.Normalize(OutPutLayer)
                        Dim OutputFL As String = App.FieldHelper.GetWorkspaceType(OutPutLayer)

                    ElseIf pCounter = 3 Then
                        ' The output schema is rebuilt only when the field table is non-empty;
                        ' parameters 0 to 2 are read again directly from paramvalues.
                        Dim pInputLayerObj As IGPParameter = paramvalues.Element(0)
                        Dim pInputAreaLayerObj As IGPParameter = paramvalues.Element(1)
                        Dim pOutputPolygonLayerObj As IGPParameter = paramvalues.Element(2)
                        Dim pInputLayerVariable As IGPValue = Me.m_pGPUtil.UnpackGPValue(pInputLayerObj)
                        Dim pInputAreaLayerVariable As IGPValue = Me.m_pGPUtil.UnpackGPValue(pInputAreaLayerObj)
                        Dim pOutputPolygonLayerVariable As IGPValue = Me.m_pGPUtil.UnpackGPValue(pOutputPolygonLayerObj)

                        Dim pOutputPolygonLayer As String = pOutputPolygonLayerVariable.GetAsText
                        If pOutputPolygonLayer.Contains(App.ResourceLoader.GetString(53818)) = True Then
                            pOutputPolygonLayer = App.PathNormalizer.Normalize(pOutputPolygonLayer)
                        End If
                        ' The workspace type string of the output path selects the conversion
                        ' branch in the Select Case below.
                        Dim OutputFC As String = App.FieldHelper.GetWorkspaceType(pOutputPolygonLayer)

                        Dim inputTable As IDETable = Me.m_pGPUtil.DecodeDETable(pInputLayerVariable)
                        ' If the first layer cannot be decoded, validation stops here and leaves
                        ' the output schema unchanged.
                        If inputTable Is Nothing Then
                            Return gpMessages
                        End If

                        Dim inputAreaTable As IDETable = m_pGPUtil.DecodeDETable(pInputAreaLayerVariable)
                        Dim Fieldedit As IFieldsEdit = inputTable.Fields
                        Dim baseFields As IFields = inputAreaTable.Fields
                        ' The input fields are cloned so that adding fields for the output leaves
                        ' the input layer's descriptor untouched.
                        Dim fields As IFieldsEdit = DirectCast(Fieldedit, IClone).Clone()

                        Dim outputvaluetable As ESRI.ArcGIS.Geoprocessing.IGPValueTable = DirectCast(Me.m_dFieldOperator, ESRI.ArcGIS.Geoprocessing.IGPValueTable)
                        Dim pFieldName As String = [String].Empty
                        ' Maps each selected source field name to its operator text; Execute
                        ' builds the same kind of map.
                        Dim newFields As New Dictionary(Of [String], [String])()

                        Dim loopCount As Integer = 0
                        ' RecordCount is re-read on each pass, so removing rows shrinks the bound
                        ' as the loop runs.
                        Do While loopCount < outputvaluetable.RecordCount
                            Dim pNewField As IGPValue = outputvaluetable.GetValue(loopCount, 0)
                            ' Rows with an empty first column are left in the table and not added
                            ' to newFields.
                            If pNewField.IsEmpty = False Then
                                Dim pInputField As String = pNewField.GetAsText
                                Dim indexbase As Integer = baseFields.FindField(pInputField)
                                ' Rows naming a field absent from the area layer are removed from
                                ' the table.
                                If indexbase <> -1 Then
                                    Dim pOutputValue As IGPValue = outputvaluetable.GetValue(loopCount, 1)
                                    Dim outField As IField = baseFields.Field(indexbase)

                                    Dim pOutputField As IGPString = New GPStringClass
                                    ' An empty operator is filled with the default code and
                                    ' written back into the table, so the dialog shows it; the
                                    ' parameter's message is cleared.
                                    If pOutputValue.IsEmpty = True Then
                                        pOutputField.Value = App.ResourceLoader.GetString(102097)
                                        outputvaluetable.SetValue(loopCount, 1, pOutputField)
                                        gpMessages.ReplaceMessage(pCounter, "")
                                    Else
                                        pFieldName = pOutputValue.GetAsText
                                        ' esriFieldType orders SmallInteger, Integer, Single and
                                        ' Double as 0 to 3, so any type above Double has its
                                        ' operator forced to the default code. For example, a
                                        ' String field (4) chosen with another operator is reset.
                                        If outField.Type > esriFieldType.esriFieldTypeDouble Then
                                            If pFieldName <> App.ResourceLoader.GetString(102097) Then
                                                pFieldName = App.ResourceLoader.GetString(102097)
                                                pOutputField.Value = App.ResourceLoader.GetString(102097)
                                                outputvaluetable.SetValue(loopCount, 1, pOutputField)
                                                gpMessages.ReplaceMessage(pCounter, "")
                                            End If
                                        End If
                                    End If

                                    ' A repeated field name keeps its first row. For rows A, B, A:
                                    ' at index 2 the second A is removed, loopCount goes from 2 to
                                    ' 1 and back to 2, and with RecordCount now 2 the loop ends.
                                    If newFields.ContainsKey(pInputField) = True Then
                                        outputvaluetable.RemoveRecord(loopCount)
                                        loopCount -= 1
                                    Else
                                        newFields.Add(pInputField, pFieldName)
                                    End If
                                Else
                                    ' Stepping back one cancels the increment below, so the row
                                    ' that shifted into this index is examined next.
                                    outputvaluetable.RemoveRecord(loopCount)
                                    loopCount -= 1
                                End If

                            End If
                            loopCount += 1
                        Loop

                        Dim fc As IFields = Nothing


                        ' Three stored type strings are accepted. The first converts fields
                        ' without a name map. The other two check the workspace and convert for a
                        ' geodatabase. Any other type is reported as an error, and the schema is
                        ' left unchanged.
                        Select Case OutputFC
                            Case App.ResourceLoader.GetString(62093)
                                fc = App.FieldHelper.ConvertFields(fields, Nothing)


                            Case App.ResourceLoader.GetString(66182), App.ResourceLoader.GetString(62112)
                                Dim si As Boolean = True
                                ' CheckWorkspace sets si by reference; when the check succeeds but
                                ' si comes back False, the output is rejected with an error.
                                If App.FieldHelper.CheckWorkspace(pOutputPolygonLayer, si) = True Then
                                    If si = False Then
                                        Dim pname As String = pGPParam.DisplayName & App.ResourceLoader.GetString(155214)
                                        gpMessages.ReplaceError(pCounter, 2, pname)
                                        Return gpMessages
                                    End If
                                End If

                                fc = App.FieldHelper.ConvertFieldsToGeodatabase(fields)

                            Case Else
                                Dim pname As String = pGPParam.DisplayName & App.ResourceLoader.GetString(155366)
                                gpMessages.ReplaceError(pCounter, 2, pname)
                                Return gpMessages
                        End Select

                        ' The converted fields replace the working copy only when a conversion
                        ' result was returned.
                        If Not fc Is Nothing Then
                            fields = DirectCast(fc, IFieldsEdit)
                        End If
                        Dim layerFields As New Dictionary(Of [String], [String])()
                        ' The area layer's fields are converted too; layerFields is indexed by
                        ' each converted field's name, and its entry is what gets compared with
                        ' the value-table names held in newFields.
                        fc = App.FieldHelper.ConvertFields(baseFields, layerFields)
                        If Not fc Is Nothing Then
                            baseFields = fc
                        End If
                        ' Selected area-layer fields are appended, except geometry and OID fields
                        ' and any name already present, so on a name clash the first layer's field
                        ' wins.
                        For fieldcnt As Integer = 0 To baseFields.FieldCount - 1
                            Dim outeField As IField = baseFields.Field(fieldcnt)
                            If newFields.ContainsKey(layerFields(outeField.Name)) = True Then
                                'Add user selected fields

                                If Not (outeField.Type = esriFieldType.esriFieldTypeGeometry OrElse outeField.Type = esriFieldType.esriFieldTypeOID) Then
                                    If fields.FindField(outeField.Name) = -1 Then
                                        fields.AddField(DirectCast(outeField, IClone).Clone())
                                    End If
                                End If
                            End If
                        Next

                        ' The output value is cloned, given polygon shape type and the built field
                        ' list, then packed back into parameter 2 so the host sees the output
                        ' schema.
                        Dim pOutputObject As IGPValue = DirectCast(pOutputPolygonLayerVariable, IClone).Clone()
                        Dim pOutputLayer As IDEFeatureClass = pOutputObject
                        'Set shape type
                        pOutputLayer.ShapeType = esriGeometryType.esriGeometryPolygon
                        ' The feature class data element is used through IDETable so its Fields
                        ' can be assigned.
                        inputTable = pOutputLayer
                        inputTable.Fields = fields

                        'Assign value to variable
                        pOutputPolygonLayerVariable = inputTable
                        Me.m_pGPUtil.PackGPValue(pOutputPolygonLayerVariable, pOutputPolygonLayerObj)

                    End If
                End If
            Next

            Return gpMessages

        Catch ex As Exception
            ' Any exception is reported as an error of code 2, with the exception description
            ' placed between two stored strings.
            gpMessages.AddError(2, App.ResourceLoader.GetString(153516) & Err.Description & App.ResourceLoader.GetString(153523))
            Return gpMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' InputPoly receives parameter 0; OutputPoly receives parameter 1, the second input layer,
        ' not the output.
        Dim InputPoly As IFeatureClass = Nothing, OutputPoly As IFeatureClass = Nothing
        ' Records whether the opening log entry was written, so the handler below writes a closing
        ' entry only after an opening one.
        Dim bLogOpen As Boolean = False
        Try
            ' The passed values are read directly; the cached parameter info stays. Positions 0
            ' to 3 follow ParameterInfo.
            Dim pGPParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
            'Input features
            m_dFieldOperator = pGPParam.Value
            ' Values held in a GP variable are unpacked to the underlying value before decoding.
            If TypeOf m_dFieldOperator Is IGPVariable Then _
                m_dFieldOperator = Me.m_pGPUtil.UnpackGPValue(m_dFieldOperator)
            Me.m_pGPUtil.DecodeFeatureLayer(m_dFieldOperator, InputPoly, Nothing)

            'Input area features
            pGPParam = CType(paramvalues.Element(1), IGPParameter)
            m_dFieldOperator = pGPParam.Value
            If TypeOf m_dFieldOperator Is IGPVariable Then _
                m_dFieldOperator = Me.m_pGPUtil.UnpackGPValue(m_dFieldOperator)
            Me.m_pGPUtil.DecodeFeatureLayer(m_dFieldOperator, OutputPoly, Nothing)

            'Output feature class
            pGPParam = CType(paramvalues.Element(2), IGPParameter)
            m_dFieldOperator = pGPParam.Value
            If TypeOf m_dFieldOperator Is IGPVariable Then _
                m_dFieldOperator = Me.m_pGPUtil.UnpackGPValue(m_dFieldOperator)

            Dim OutputLayer As String = m_dFieldOperator.GetAsText
            Dim mygeoprocessor As IGeoProcessorSettings = envMgr
            'Check Out Feature; it is deleted once the checks below have passed
            Dim pOutVal As IGPValue = Nothing
            ' An existing output with overwrite enabled is remembered for deletion later; with
            ' overwrite off, an error is added and nothing else runs.
            If Me.m_pGPUtil.Exists(m_dFieldOperator) = True Then
                If mygeoprocessor.OverwriteOutput = True Then
                    pOutVal = m_dFieldOperator
                Else
                    message.AddError(2, OutputLayer & App.ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            pGPParam = CType(paramvalues.Element(3), IGPParameter)
            m_dFieldOperator = pGPParam.Value
            If TypeOf m_dFieldOperator Is IGPVariable Then _
                m_dFieldOperator = Me.m_pGPUtil.UnpackGPValue(m_dFieldOperator)
            ' Unlike Validate, rows with an empty operator are skipped here, and a repeated field
            ' name keeps its first row.
            Dim newFields As New Dictionary(Of [String], [String])()
            'Get descriptors for the attribute columns to add to the output layer from the value table.
            Dim outputvaluetable As ESRI.ArcGIS.Geoprocessing.IGPValueTable = DirectCast(m_dFieldOperator, ESRI.ArcGIS.Geoprocessing.IGPValueTable)
            For loopCount As Integer = 0 To outputvaluetable.RecordCount - 1
                Dim pMetaDataField As IGPValue = outputvaluetable.GetValue(loopCount, 0)
                If pMetaDataField.IsEmpty = False Then
                    Dim pMetaDataFieldName As String = pMetaDataField.GetAsText
                    Dim pMetaDataFieldOutputType As IGPValue = outputvaluetable.GetValue(loopCount, 1)
                    If pMetaDataFieldOutputType.IsEmpty = False Then
                        Dim pMetaDataOutputFieldTypeName As String = pMetaDataFieldOutputType.GetAsText
                        If newFields.ContainsKey(pMetaDataFieldName) = False Then _
                            newFields.Add(pMetaDataFieldName, pMetaDataOutputFieldTypeName)
                    End If
                End If

            Next

            ' If twice lookup entry 5 plus entries 2 and 9 does not equal 10, a stored message is
            ' shown and the tool exits; otherwise the licence key is checked. Neither path adds a
            ' geoprocessing error.
            If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
                Dim shown As Boolean = App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                Exit Sub
            Else
                If App.KeyTable.CheckLicense(App.KeyTable.GetLicenseKey()) = False Then
                    App.NativeMethods.ShowMessage(App.ResourceLoader.GetString(148))
                    Exit Sub
                End If
            End If


            ' The existing output is deleted only after the checks above pass, so an early exit
            ' leaves it in place; a warning records the overwrite.
            If pOutVal IsNot Nothing Then
                message.AddWarning(OutputLayer & App.ResourceLoader.GetString(153542))
                Me.m_pGPUtil.Delete(pOutVal)
            End If

            ' The log path string appears only in the failure message below.
            Dim pLogFilePath As String = App.ResourceLoader.GetString(155425)
            Dim gptoolname As String = IGPFunction_DisplayName
            Dim pWriteFileMessage As String = App.ResourceLoader.GetString(155480)
            ' The opening log entry is written before bLogOpen is set, so an exception during this
            ' write produces no closing entry.
            App.DialogHelper.WriteLog(pWriteFileMessage, gptoolname, True)
            bLogOpen = True


            ' The transfer receives both layers, the output path text and the field-to-operator
            ' map; a Nothing result is treated as failure.
            Dim outputObject As IFeatureClass = App.FeatureMerger.TransferAttributes(InputPoly, OutputPoly, OutputLayer, newFields)
            If outputObject Is Nothing Then
                ' Failure adds an error combining the tool's display name and log path, then
                ' writes a failure entry and the closing entry.
                message.AddError(2, App.ResourceLoader.GetString(153836) & gptoolname & pLogFilePath)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54021), gptoolname, True)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                ' Success writes a completion entry and then the same closing entry as the failure
                ' path.
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54127), gptoolname, True)
                App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
            End If

        Catch ex As Exception
            ' An exception here adds an error and writes the closing log entry.
            message.AddError(2, App.ResourceLoader.GetString(178602) & Err.Description)
            If bLogOpen Then App.DialogHelper.WriteLog(App.ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub
#End Region


End Class

End Namespace
