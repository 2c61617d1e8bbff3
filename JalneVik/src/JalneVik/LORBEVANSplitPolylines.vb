' Geoprocessing tool that splits the polylines of one layer into a new feature class, driven by a
' method choice and an optional angular threshold, and carries attribute fields over under
' per-field combination rules. ParameterInfo fixes five parameters at positions 0 to 4: input
' layer, output feature class, method, threshold and field-rule table. Validate and Execute both
' read the parameters by those same indexes. Validate runs while the user edits: it describes the
' output schema from the input fields and corrects rows of the rule table. Execute reads the run's
' values, turns the table into two dictionaries of field rules and passes everything to
' FeatureClassBuilder.ETMultiSegmentPolylines10. mpTOCValue is scratch that every step overwrites,
' so it carries nothing useful between calls.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements the geoprocessing function contract: the framework asks for ParameterInfo, calls
''' Validate as values change, and calls Execute with the final values of a run.
''' </summary>
Public Class LORBEVANSplitPolylines
    'IMPORTANT : Setting this stuff up works exactly the same for all GP functions
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

#Region "Members of IGPToolBackground"
    ''' <summary>
    ''' The getter returns whatever NativeMethods.run_gp_btn reports at the time of the call. The
    ''' setter discards the value it is given, so setting the property has no effect.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.run_gp_btn()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
#End Region

#Region "Members of IGPFunction"

    ''' <summary>
    ''' Validate fills this from ParameterInfo only while it is Nothing. Execute reads the values
    ''' of the run from its own local array.
    ''' </summary>
    Private m_aoInParamValues As IArray 'GP Params at 2.0 get populated automatically
    ''' <summary>
    ''' Holds the most recently unpacked parameter value. Validate and Execute both reassign it
    ''' before each use, so code must never rely on it keeping a value from an earlier step.
    ''' </summary>
    Private mpTOCValue As IGPValue

    ''' <summary>
    ''' A single GPUtilities instance is shared by Validate and Execute for unpacking and packing
    ''' values, decoding layers and tables, and checking for or deleting an existing output.
    ''' </summary>
    Private gpUnpack As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

    Private ReadOnly Property DisplayName() As String Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return My.Resources.LORBEVANSplitPolylines1
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.FunctionFullName(94)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1125
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined directly to the resource text,
            ' with no separator added, so the resource string itself must supply any separator the
            ' path needs.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & My.Resources.strHelpFile
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.Resources.ETGWsplitPolylinesByAngleMD
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return m_sToolName
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied for this tool.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Execute runs its own KeyTable.CheckVersion test before doing any work, so this answer is
        ' not the only gate on running the tool.
        Return KeyTable.mdCheckVersionNo()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements _
          ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A new array is built on every read. If any step throws, the property returns
            ' Nothing. Validate would then fail on Count and report the failure through its own
            ' catch.
            Dim [paramArray] As IArray
            Dim paramValue As IGPParameterEdit

            Dim uidExt As UID = New UIDClass
            Try
                ' This UID is attached as the control class of the field-rule table parameter
                ' below.
                uidExt.Value = "ETGeoWizards.LORBEVANSplitPolylines"

                [paramArray] = New ESRI.ArcGIS.esriSystem.Array
                paramValue = New GPParameter
                ' The domain restricts the input layer to polyline geometry.
                Dim featureFrom As IGPFeatureClassDomain = New GPFeatureClassDomain
                featureFrom.AddType(esriGeometryType.esriGeometryPolyline)

                '0 Source polyline layer.............................
                paramValue.DataType = New GPFeatureLayerType
                paramValue.Domain = featureFrom

                paramValue.Value = New GPFeatureLayer
                paramValue.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramValue.DisplayName = My.Resources.strPolylineLayer
                ' The field-rule table declares a dependency on this exact name, so renaming the
                ' parameter requires changing both places.
                paramValue.Name = "Source_Polyline_Layer"
                paramValue.Enabled = True
                paramValue.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(paramValue)

                '1 .Result  ............................
                paramValue = New GPParameter
                ' The output is declared as a DEFeatureClass so that Validate can give it a field
                ' list and shape type before the tool runs.
                paramValue.DataType = New DEFeatureClassType
                paramValue.Value = New DEFeatureClass
                paramValue.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                paramValue.DisplayName = My.Resources.strPolylineLayerResultant
                paramValue.Name = "Result"
                paramValue.Enabled = True
                paramValue.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(paramValue)
                '2 ...method
                paramValue = New GPParameter
                paramValue.DataType = New GPStringType

                paramValue.Value = New GPString
                paramValue.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramValue.DisplayName = My.Resources.strMethod
                paramValue.Enabled = True
                ' The parameter name is loaded from resources by numeric id, not written as a
                ' literal.
                paramValue.Name = ResourceLoader.GetString(188302)
                paramValue.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each coded value uses the same resource text as both its code and its name.
                ' Validate and Execute compare the chosen method against these texts, so editing a
                ' resource string changes which method matches.
                Dim aCodedValues2 As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New GPCodedValueDomainClass()
                With aCodedValues2
                    .AddStringCode(My.Resources.strMethodparams1Free, My.Resources.strMethodparams1Free)
                    .AddStringCode(My.Resources.strMethodparams2SnapAngles, My.Resources.strMethodparams2SnapAngles)
                    .AddStringCode(My.Resources.strMethodparams3ChangeDirection, My.Resources.strMethodparams3ChangeDirection)
                    .AddStringCode(My.Resources.strMethodparams4PolylineEnds, My.Resources.strMethodparams4PolylineEnds)
                    .AddStringCode(My.Resources.strMethodparams5PolylineMiddle, My.Resources.strMethodparams5PolylineMiddle)
                End With
                paramValue.Domain = aCodedValues2
                [paramArray].Add(paramValue)

                '3 threshold  ...........................
                paramValue = New GPParameter
                paramValue.DataType = New GPDoubleType
                paramValue.Value = New GPDouble
                paramValue.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramValue.DisplayName = My.Resources.strAngularThr
                paramValue.Enabled = True
                paramValue.Name = "threshold"
                ' The threshold is optional here. Validate flags it as missing, and Execute
                ' refuses to run, when it is empty and the method is anything other than the free
                ' method.
                paramValue.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(paramValue)

                '4 field list ......................
                paramValue = New GPParameter
                Dim uidField As UID = New UIDClass
                ' The three table columns below share this UID, whose value is loaded from
                ' resources.
                uidField.Value = ResourceLoader.GetString(152444)
                Dim FieldDomain3 As IGPCodedValueDomain = New GPCodedValueDomain

                ' These five texts are the combination rules a row may choose. Validate and
                ' Execute compare column 1 of each row against the same resource strings.
                FieldDomain3.AddStringCode(My.Resources.strFichaNewField_Sum, My.Resources.strFichaNewField_Sum)
                FieldDomain3.AddStringCode(My.Resources.strFichaNewField_Join, My.Resources.strFichaNewField_Join)
                FieldDomain3.AddStringCode(My.Resources.strFichaNewField_Copy, My.Resources.strFichaNewField_Copy)
                FieldDomain3.AddStringCode(My.Resources.strFichaNewField_StatisticsFunction_Count, My.Resources.strFichaNewField_StatisticsFunction_Count)
                FieldDomain3.AddStringCode(My.Resources.strFichaNewField_StatisticsFunction_IDmax, My.Resources.strFichaNewField_StatisticsFunction_IDmax)

                Dim FieldDomain As IGPFieldDomain = New GPFieldDomain
                FieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                FieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                FieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                FieldDomain.AddType(esriFieldType.esriFieldTypeString)
                FieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                FieldDomain.AddType(esriFieldType.esriFieldTypeString)

                Dim FieldDomain4 As IGPFieldDomain = New GPFieldDomain
                FieldDomain4.AddType(esriFieldType.esriFieldTypeDouble)
                FieldDomain4.AddType(esriFieldType.esriFieldTypeInteger)
                FieldDomain4.AddType(esriFieldType.esriFieldTypeSingle)
                FieldDomain4.AddType(esriFieldType.esriFieldTypeString)
                FieldDomain4.AddType(esriFieldType.esriFieldTypeSmallInteger)

                ' The composite domain bundles the two field-type domains and the coded rule list,
                ' and is set as the domain of the table parameter.
                Dim FieldDomaincomposite As IGPCompositeDomain = New GPCompositeDomain
                FieldDomaincomposite.AddDomain(FieldDomain)
                FieldDomaincomposite.AddDomain(FieldDomain3)
                FieldDomaincomposite.AddDomain(FieldDomain4)

                Dim tableType As IGPValueTableType = New GPValueTableType
                Dim fldType1 As IGPDataType = New FieldType
                ' Column order is fixed: 0 is the source field, 1 is the rule text and 2 is a
                ' second field. Validate and Execute read the columns by these indexes.
                tableType.AddDataType(fldType1, My.Resources.strField, 10, uidField)
                Dim MethodType1 As IGPDataType = New GPStringType
                tableType.AddDataType(MethodType1, My.Resources.strFichaNewField_Strategy, 10, uidField)
                Dim MethodType2 As IGPDataType = New FieldType
                tableType.AddDataType(MethodType2, My.Resources.strFichaNewField_Strategy2, 10, uidField)
                paramValue.DataType = tableType

                ' The starting value is an empty table declared with the same three column types
                ' as the table type above.
                Dim adicional As IGPValueTable = New GPValueTable
                adicional.AddDataType(fldType1)
                adicional.AddDataType(MethodType1)
                adicional.AddDataType(MethodType2)

                paramValue.Value = adicional
                paramValue.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramValue.DisplayName = My.Resources.strAdditional
                paramValue.Enabled = True
                ' The dependency ties the field columns to the input layer parameter by name.
                paramValue.AddDependency("Source_Polyline_Layer")
                paramValue.Name = "adicional"
                paramValue.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paramValue.ControlCLSID = uidExt
                paramValue.Domain = FieldDomaincomposite
                [paramArray].Add(paramValue)

                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Validate first runs the framework's own validation, then walks the parameters by index. For
    ''' the output, it rebuilds the described schema from a clone of the input fields, narrowed
    ''' according to the method, and adds ORIG_FID if it is missing. For the threshold, it rejects
    ''' negative values. For the rule table, it drops unusable rows and resets or checks each row's
    ''' rule. An empty threshold with a non-free method is reported as an error. Any exception
    ''' becomes a single error message.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, _
           ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
           As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pField As IField
        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldEdit As IFieldEdit
        Dim pFields As IFields
        Dim pFieldsEdit2 As IFieldsEdit
        Dim pMessages As IGPMessages

        Dim pDETable As IDETable
        Dim pDEFeatureclass As IDEFeatureClass
        Dim pDEFeatureclass2 As IDEFeatureClass
        Dim pGPValue As IGPValue
        Dim pGPValue2 As IGPValue
        Dim pGPValue4 As IGPValue
        Dim pParameter As IGPParameter
        Dim pClone As IClone
        Dim pCloneValue As IGPValue
        Dim sMethod As String
        Dim pParameter2 As IGPParameter
        Dim pGPString As IGPString
        Dim iField3 As Integer
        Dim iNewConcatenatedfield As Integer
        Dim pField3 As IField
        Dim iRecord3 As Integer
        Dim sName As String
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pGPParameter As IGPParameter
        Dim pGPParameter4 As IGPParameter

        pMessages = New GPMessages
        Dim pGPValueTable As IGPValueTable
        Try
            ' The return value of isTOCVersion2 is ignored; the call is made only for its effect.
            NativeMethods.isTOCVersion2() 'update from TOC file Version 2
            ' ParameterInfo is cached on the first call, and later passes reuse that same array as
            ' the reference for InternalValidate.
            If m_aoInParamValues Is Nothing Then
                m_aoInParamValues = ParameterInfo
            End If
            ' InternalValidate returns one message per parameter. This is why GetMessage(i),
            ' ReplaceError(i, ...) and ReplaceMessage(i, ...) all address the same index as the
            ' loop.
            pMessages = gpUnpack.InternalValidate(m_aoInParamValues, paramvalues, updateValues, True, envMgr)
            For i = 0 To m_aoInParamValues.Count() - 1
                pParameter = m_aoInParamValues.Element(i)
                pParameter2 = paramvalues.Element(i)   'paramvalues updates
                mpTOCValue = gpUnpack.UnpackGPValue(pParameter2)
                Dim pMsgs As IGPMessage
                pMsgs = pMessages.GetMessage(i)

                ' An empty value skips every check in this branch. Only the threshold has a rule
                ' for the empty case, in the Else branch further down.
                If Not mpTOCValue.IsEmpty Then
                    If i = 0 Then 'Enter layer
                        If gpUnpack.Exists(mpTOCValue) Then
                            Dim sName1 As String = mpTOCValue.GetAsText
                            If sName1.Contains(msLayers) Then sName1 = PathNormalizer.AbsoluteName(sName1)
                        End If

                    ElseIf i = 1 Then 'Replica of Input feature
                        ' A name containing msLayers is turned into an absolute path before it is
                        ' looked up.
                        sName = mpTOCValue.GetAsText
                        If sName.Contains(msLayers) Then sName = PathNormalizer.AbsoluteName(sName)

                        ' The output schema is rebuilt only when getSaveMDTable returns non-empty
                        ' text for the output name. That text then picks which field reduction
                        ' applies.
                        sMethod = FieldHelper.getSaveMDTable(sName)
                        If sMethod <> String.Empty Then
                            pGPParameter = paramvalues.Element(0)
                            pGPValue2 = gpUnpack.UnpackGPValue(pGPParameter)

                            ' If the input cannot be decoded, Exit For leaves the parameter loop,
                            ' so the threshold and table checks are skipped on this pass.
                            pDETable = gpUnpack.DecodeDETable(pGPValue2)
                            If pDETable Is Nothing Then
                                Exit For
                            End If
                            pDEFeatureclass = pDETable
                            pFieldsEdit2 = pDETable.Fields
                            pClone = pFieldsEdit2
                            ' The input fields are cloned so that the edits below never change the
                            ' input layer's own field set.
                            pFieldsEdit = pClone.Clone

                            pFields = Nothing   'Only the fields of the output layer
                            ' Three method texts, loaded by resource id, are recognised. One
                            ' reduces the fields with FieldsNeeded. The other two run the
                            ' createLine check and then ConcatenateFields2. Any other text is
                            ' reported as an error and stops the loop.
                            If sMethod = ResourceLoader.GetString(62093) Then
                                pFields = FieldHelper.FieldsNeeded(pFieldsEdit, Nothing)
                            ElseIf sMethod = ResourceLoader.GetString(66182) Or sMethod = ResourceLoader.GetString(62112) Then
                                Dim isAngle As Boolean = True
                                ' The method is rejected only when createLine returns True and
                                ' isAngle is False afterwards. If createLine returns False, the
                                ' fields are concatenated without that check.
                                If FieldHelper.createLine(sName, isAngle) Then
                                    If Not isAngle Then
                                        pMessages.ReplaceError(i, 2, pParameter.DisplayName & My.Resources.strMethodIncorrect)
                                        Exit For
                                    End If
                                End If
                                pFields = FieldHelper.ConcatenateFields2(pFieldsEdit)
                            Else
                                pMessages.ReplaceError(i, 2, pParameter.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If

                            ' If the helper returns Nothing, the unreduced clone of the input
                            ' fields is kept.
                            If Not pFields Is Nothing Then
                                pFieldsEdit = pFields
                            End If

                            ' An integer ORIG_FID field is added whenever the field set lacks one,
                            ' so the described output always contains it.
                            iField3 = pFieldsEdit.FindField("ORIG_FID")
                            If iField3 = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = "ORIG_FID"
                                pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pFieldEdit)
                            End If

                            ' The output value is cloned and edited, then written back, rather
                            ' than changing the framework's value in place. The shape type is
                            ' copied from the input.
                            pClone = mpTOCValue
                            pCloneValue = pClone.Clone
                            pDEFeatureclass2 = pCloneValue

                            pDEFeatureclass2.ShapeType = pDEFeatureclass.ShapeType

                            pDETable = pDEFeatureclass2
                            pDETable.Fields = pFieldsEdit
                            pCloneValue = pDETable

                            ' Packing writes the described schema into the live parameter the
                            ' framework shows.
                            gpUnpack.PackGPValue(pCloneValue, pParameter2)
                        End If

                    ElseIf i = 2 Then 'Method

                    ElseIf i = 3 Then 'Threshold angle
                        ' A negative threshold is an error, while 0 is accepted: -5 fails and 0
                        ' passes. Text that CDbl cannot convert throws, and the exception is
                        ' reported through the catch at the end.
                        If CDbl(mpTOCValue.GetAsText) < 0 Then
                            pMessages.ReplaceError(i, 2, pParameter.DisplayName & My.Resources.strGPwarnThresholdAngle)
                        End If

                    ElseIf i = 4 Then 'Table
                        ' Checking the table needs the input layer, for its fields, and the output
                        ' name, so both are unpacked here.
                        pGPParameter = paramvalues.Element(0)
                        pGPParameter4 = paramvalues.Element(1)
                        pGPValue2 = gpUnpack.UnpackGPValue(pGPParameter)
                        pGPValue4 = gpUnpack.UnpackGPValue(pGPParameter4)

                        sName = pGPValue4.GetAsText
                        If sName.Contains(msLayers) Then
                            sName = PathNormalizer.AbsoluteName(sName)
                        End If
                        sMethod = FieldHelper.getSaveMDTable(sName)

                        pDETable = gpUnpack.DecodeDETable(pGPValue2)
                        If pDETable Is Nothing Then
                            Exit For
                        End If
                        pDEFeatureclass = pDETable
                        ' Original fields
                        pFieldsEdit2 = pDETable.Fields
                        pClone = pFieldsEdit2
                        ' Row field names are looked up in a clone of the input fields, not in the
                        ' output schema built above.
                        pFieldsEdit = pClone.Clone

                        pGPValueTable = mpTOCValue
                        Dim sField As String = String.Empty
                        Dim sField2 As String = String.Empty

                        ' A row is removed when its field is missing, is the geometry field, or is
                        ' not editable. Each removal ends this row loop, so at most one row is
                        ' removed per Validate pass. Exit For here leaves only the row loop, not
                        ' the parameter loop.
                        For iRecord3 = 0 To pGPValueTable.RecordCount - 1
                            pGPValue = pGPValueTable.GetValue(iRecord3, 0)
                            If Not pGPValue.IsEmpty Then
                                Dim sFieldcomp As String = pGPValue.GetAsText
                                iField3 = pFieldsEdit.FindField(sFieldcomp)
                                If iField3 <> -1 Then
                                    pField = pFieldsEdit.Field(iField3)
                                    ' The numeric test relies on the esriFieldType order:
                                    ' SmallInteger, Integer, Single and Double are the values up
                                    ' to esriFieldTypeDouble. Every type after Double takes the
                                    ' text branch.
                                    If Not pField.Type = esriFieldType.esriFieldTypeGeometry Then
                                        If Not pField.Editable Then
                                            pGPValueTable.RemoveRecord(iRecord3)
                                            Exit For
                                        End If

                                        pGPValue2 = pGPValueTable.GetValue(iRecord3, 1)  'Combination
                                        pGPString = New GPString
                                        ' An empty rule defaults to Sum, and the message for the
                                        ' table is cleared.
                                        If pGPValue2.IsEmpty Then
                                            pGPString.Value = My.Resources.strFichaNewField_Sum
                                            pGPValueTable.SetValue(iRecord3, 1, pGPString)
                                            pMessages.ReplaceMessage(i, "")
                                        Else
                                            sField = pGPValue2.GetAsText
                                            If pField.Type <= esriFieldType.esriFieldTypeDouble Then   'Numeric
                                                ' A numeric field accepts Sum, Copy, Count and
                                                ' IDmax. Any other rule is reset to Sum; for
                                                ' example, Join on a Double field becomes Sum.
                                                If sField <> My.Resources.strFichaNewField_Sum And sField <> My.Resources.strFichaNewField_Copy And sField <> My.Resources.strFichaNewField_StatisticsFunction_Count And sField <> My.Resources.strFichaNewField_StatisticsFunction_IDmax Then
                                                    pGPString.Value = My.Resources.strFichaNewField_Sum
                                                    pGPValueTable.SetValue(iRecord3, 1, pGPString)
                                                    pMessages.ReplaceMessage(i, "")
                                                Else
                                                    ' Count and IDmax need column 2 to name an existing
                                                    ' numeric field. An unknown name adds the
                                                    ' strNewConcLabel error, and a non-numeric field
                                                    ' adds the strNewConcLabelError error. Either one
                                                    ' ends the row loop.
                                                    If sField = My.Resources.strFichaNewField_StatisticsFunction_Count Or sField = My.Resources.strFichaNewField_StatisticsFunction_IDmax Then
                                                        pGPValue4 = pGPValueTable.GetValue(iRecord3, 2)
                                                        sField2 = pGPValue4.GetAsText 'field to concatenate
                                                        iNewConcatenatedfield = pFieldsEdit.FindField(sField2)
                                                        If iNewConcatenatedfield = -1 Then
                                                            pMessages.ReplaceError(i, 2, My.Resources.strNewConcLabel)
                                                            Exit For
                                                        End If
                                                        pField3 = pFieldsEdit.Field(iNewConcatenatedfield)
                                                        If pField3.Type > esriFieldType.esriFieldTypeDouble Then
                                                            pMessages.ReplaceError(i, 2, My.Resources.strNewConcLabelError)
                                                            Exit For
                                                        End If
                                                        pMessages.ReplaceMessage(i, "")
                                                    Else
                                                        ' Sum and Copy use no second field, so column 2 is
                                                        ' cleared.
                                                        pGPString.Value = String.Empty
                                                        pGPValueTable.SetValue(iRecord3, 2, pGPString)
                                                    End If
                                                End If
                                            Else 'text
                                                ' A text field accepts Sum, Join, Count and IDmax.
                                                ' Copy, or any other rule, is reset to Sum.
                                                If sField <> My.Resources.strFichaNewField_Sum And sField <> My.Resources.strFichaNewField_Join And sField <> My.Resources.strFichaNewField_StatisticsFunction_Count And sField <> My.Resources.strFichaNewField_StatisticsFunction_IDmax Then
                                                    pGPString.Value = My.Resources.strFichaNewField_Sum
                                                    pGPValueTable.SetValue(iRecord3, 1, pGPString)
                                                    pMessages.ReplaceMessage(i, "")
                                                Else
                                                    If sField = My.Resources.strFichaNewField_StatisticsFunction_Count Or sField = My.Resources.strFichaNewField_StatisticsFunction_IDmax Then
                                                        pGPValue4 = pGPValueTable.GetValue(iRecord3, 2)
                                                        sField2 = pGPValue4.GetAsText 'field to concatenate
                                                        iNewConcatenatedfield = pFieldsEdit.FindField(sField2)
                                                        If iNewConcatenatedfield = -1 Then
                                                            pMessages.ReplaceError(i, 2, My.Resources.strNewConcLabel)
                                                            Exit For
                                                        End If
                                                        pField3 = pFieldsEdit.Field(iNewConcatenatedfield)
                                                        If pField3.Type > esriFieldType.esriFieldTypeDouble Then
                                                            pMessages.ReplaceError(i, 2, My.Resources.strNewConcLabelError)
                                                            Exit For
                                                        End If
                                                        pMessages.ReplaceMessage(i, "")
                                                    Else
                                                        ' Sum and Join use no second field, so column 2 is
                                                        ' cleared.
                                                        pGPString.Value = String.Empty
                                                        pGPValueTable.SetValue(iRecord3, 2, pGPString)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        pGPValueTable.RemoveRecord(iRecord3) 'geometry
                                        Exit For
                                    End If
                                Else
                                    pGPValueTable.RemoveRecord(iRecord3)
                                    Exit For
                                End If
                            End If
                        Next

                    End If

                Else
                    ' An empty threshold is an error only when a method is chosen and it is not
                    ' the free method. With no method chosen, no error is added.
                    If i = 3 Then 'Threshold
                        pGPParameter = paramvalues.Element(2)
                        pGPValue2 = gpUnpack.UnpackGPValue(pGPParameter)
                        Dim sLabel2 As String = pGPValue2.GetAsText
                        If sLabel2 <> String.Empty And sLabel2 <> My.Resources.strMethodparams1Free Then
                            pMessages.ReplaceError(i, 2, pParameter.DisplayName & ResourceLoader.GetString(188389))
                        End If
                    End If

                End If

            Next

            ' Assigning to the function name sets the return value to the messages collected in
            ' this pass.
            Validate = pMessages

        Catch ex As Exception
            ' Any exception adds one error carrying Err.Description, and the messages gathered so
            ' far are returned.
            pMessages.AddError(2, My.Resources.strExceptionError & Err.Description & vbCrLf)

            Return pMessages
        End Try

    End Function

    ''' <summary>
    ''' Execute reads all five parameters from the run's own array, unpacking variables, and settles
    ''' how an existing output is handled. It turns the threshold into a number and builds the
    ''' field-rule dictionaries. It then checks the version, removes an allowed existing output,
    ''' opens the log and calls the builder. Every failure is reported through the message object
    ''' passed in.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
        ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
        ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
        ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements _
        ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim sName As String
        Dim threshold As Double
        Dim pFclass As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing
        Dim bLogOpen As Boolean = False

        Try
            ' This local shadows the cached field, so Execute always uses this run's values and
            ' leaves the array cached by Validate untouched.
            Dim m_aoInParamValues As IArray = paramvalues

            'Enter Variables.....................................

            '1 ..Input layer  ..................................
            Dim pGPParameter As IGPParameter = m_aoInParamValues.Element(0)
            mpTOCValue = pGPParameter.Value

            'The layer file name given as parameter value may arrive as an IGPVariable,
            'so it has to be unpacked here
            If TypeOf mpTOCValue Is IGPVariable Then
                mpTOCValue = gpUnpack.UnpackGPValue(mpTOCValue)
            End If

            ' DecodeFeatureLayer fills pFclass, the input class whose fields and features are used
            ' below.
            gpUnpack.DecodeFeatureLayer(mpTOCValue, pFclass, pQueryFilter)

            '2 ..Output  ..................................
            pGPParameter = m_aoInParamValues.Element(1)
            mpTOCValue = pGPParameter.Value
            If TypeOf mpTOCValue Is IGPVariable Then
                mpTOCValue = gpUnpack.UnpackGPValue(mpTOCValue)
            End If
            sName = mpTOCValue.GetAsText()

            Dim eGP_Set As IGeoProcessorSettings
            eGP_Set = envMgr
            ' An existing output is deleted only when the environment allows overwriting, once the
            ' checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            ' If the output already exists and overwriting is allowed, it is only remembered here
            ' and deleted after the later checks pass. If overwriting is not allowed, the run
            ' stops before any work is done.
            If gpUnpack.Exists(mpTOCValue) = True Then
                If eGP_Set.OverwriteOutput Then
                    pOutVal = mpTOCValue
                Else
                    message.AddError(2, sName & My.Resources.strErrorExists)
                    Exit Sub
                End If
            End If

            '3 ..method  ..................................
            pGPParameter = m_aoInParamValues.Element(2)
            mpTOCValue = pGPParameter.Value
            If TypeOf mpTOCValue Is IGPVariable Then
                mpTOCValue = gpUnpack.UnpackGPValue(mpTOCValue)
            End If
            Dim sMethod As String = mpTOCValue.GetAsText

            '4 .threshold  ..................................
            pGPParameter = m_aoInParamValues.Element(3)
            mpTOCValue = pGPParameter.Value
            If TypeOf mpTOCValue Is IGPVariable Then mpTOCValue = gpUnpack.UnpackGPValue(mpTOCValue)
            ' An empty or non-numeric threshold becomes 0 under the free method and is an error
            ' for every other method. For example, a snap method with an empty threshold stops the
            ' run, while the free method with "abc" runs with 0.
            If mpTOCValue.IsEmpty Then
                If sMethod <> My.Resources.strMethodparams1Free Then
                    message.AddError(2, My.Resources.strGPErrorSnappingAngle)
                    Exit Sub
                End If
                threshold = 0
            Else
                If IsNumeric(mpTOCValue.GetAsText) Then
                    threshold = CDbl(mpTOCValue.GetAsText)
                Else
                    If sMethod <> My.Resources.strMethodparams1Free Then
                        message.AddError(2, My.Resources.strGPErrorSnappingAngle)
                        Exit Sub
                    Else
                        threshold = 0
                    End If
                End If
            End If

            '5 fields to keep'   - - - - - - - - - - - - - - - - - - - -
            Dim pField As IField
            ' Each editable input field starts mapped to Sum. Fields that are not editable are
            ' never passed to the builder.
            Dim Dfields2keep As New Dictionary(Of String, String)
            Dim pFieldsA As IFields = pFclass.Fields
            For i = 0 To pFieldsA.FieldCount - 1
                pField = pFieldsA.Field(i)
                If pField.Editable Then Dfields2keep.Add(pField.Name, My.Resources.strFichaNewField_Sum)
            Next

            '5 fields modes'   - - - - - - - - - - - - - - - - - - - -
            pGPParameter = m_aoInParamValues.Element(4)
            mpTOCValue = pGPParameter.Value
            If TypeOf mpTOCValue Is IGPVariable Then
                mpTOCValue = gpUnpack.UnpackGPValue(mpTOCValue)
            End If

            Dim pGPValueTable As IGPValueTable

            ' Dfields2keep3 collects the second fields chosen by Count or IDmax rows, each mapped
            ' to strFieldIsNew.
            Dim Dfields2keep3 As New Dictionary(Of String, String) 'new fields
            Dim sLarge As String = String.Empty

            Dim pValue3 As IGPValue
            Dim pGPValue As IGPValue

            Dim sCombChosen As String, pGPValue2 As IGPValue, sFieldChosen As String
            Dim iField5 As Integer, pField5 As IField

            pGPValueTable = mpTOCValue

            For i3 = 0 To pGPValueTable.RecordCount - 1
                pGPValue = pGPValueTable.GetValue(i3, 0)
                If Not pGPValue.IsEmpty Then

                    Dim sFieldOrig As String = pGPValue.GetAsText
                    pValue3 = pGPValueTable.GetValue(i3, 1) 'StatisticsCombination
                    If Not pValue3.IsEmpty Then
                        sCombChosen = pValue3.GetAsText()
                        ' Take row (A, Count, B), where B exists and A is editable.
                        ' Dfields2keep(A) becomes Count followed by strGParrowcomb and B,
                        ' Dfields2keep3(B) is set, and B is removed from Dfields2keep. This
                        ' happens only if A is not already a key of Dfields2keep3.
                        If sCombChosen = My.Resources.strFichaNewField_StatisticsFunction_Count Or _
                            sCombChosen = My.Resources.strFichaNewField_StatisticsFunction_IDmax Then
                            'Field
                            pGPValue2 = pGPValueTable.GetValue(i3, 2)
                            If Not pGPValue2.IsEmpty Then
                                sFieldChosen = pGPValue2.GetAsText()
                                iField5 = pFclass.FindField(sFieldChosen)
                                If iField5 <> -1 Then
                                    pField5 = pFclass.Fields.Field(iField5)
                                    ' The class's own spelling of the field name replaces the text
                                    ' typed in the row.
                                    sFieldChosen = pField5.Name
                                    If Not Dfields2keep3.ContainsKey(sFieldOrig) Then
                                        sCombChosen = sCombChosen & My.Resources.strGParrowcomb & sFieldChosen
                                        If Dfields2keep.ContainsKey(sFieldOrig) Then
                                            Dfields2keep(sFieldOrig) = sCombChosen
                                            ' Two rows may pick the same second field; it is
                                            ' recorded once.
                                            Dfields2keep3(sFieldChosen) = My.Resources.strFieldIsNew
                                            If Dfields2keep.ContainsKey(sFieldChosen) Then
                                                Dim result As Boolean = Dfields2keep.Remove(sFieldChosen)
                                            End If
                                        End If
                                    End If   'The same Source field can be targeting two combinations
                                Else
                                    ' If the second field is not found, the source field is marked
                                    ' strNotAvaliableField. The indexer adds the key when it is
                                    ' absent.
                                    Dfields2keep(sFieldOrig) = My.Resources.strNotAvaliableField
                                End If
                            End If
                        Else

                            'other
                            If Dfields2keep.ContainsKey(sFieldOrig) Then
                                ' Other rules only overwrite fields already in the dictionary.
                                ' Rows naming non-editable or unknown fields are ignored.
                                Dfields2keep(sFieldOrig) = sCombChosen
                            End If

                        End If
                    End If
                End If
            Next i3

            '6 finalOp  ..................................
            Dim FeatClass As IFeatureClass

            Dim bVerbose As Boolean
            ' If the sum built from these three LookupTables.Offsets entries is not 10, the
            ' message is shown through NativeMethods.mdErrorMsg and the run stops. Nothing is
            ' added to the geoprocessing messages in that case.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bVerbose = NativeMethods.mdErrorMsg(My.Resources.strGPREquiresArcEd)
                Exit Sub
            End If

            ' A failed version check stops the run the same way, with the message shown through
            ' NativeMethods.mdErrorMsg.
            If Not KeyTable.CheckVersion(KeyTable.GetVersionNo()) Then
                bVerbose = NativeMethods.mdErrorMsg(My.Resources.strGPREquiresArcEd)
                Exit Sub
            End If

            ' Deletion is deferred to this point, so any earlier failed check leaves the existing
            ' output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sName & My.Resources.strWarningExists)
                gpUnpack.Delete(pOutVal)
            End If

            Dim toolType As String = My.Resources.strLORBEVANSplitPolylines
            Dim toolname As String
            toolname = DisplayName
            ' bLogOpen is set as soon as the log is opened, so the catch knows to write the
            ' closing entry.
            bVerbose = DialogHelper.WriteLog(ResourceLoader.GetString(155480), toolname, True)
            bLogOpen = True

            ' The builder receives the input class, the output name, the method text, the
            ' threshold and both rule dictionaries. A result of Nothing is reported as an error,
            ' and the log records the failure and is then closed.
            FeatClass = FeatureClassBuilder.ETMultiSegmentPolylines10(pFclass, sName, sMethod, threshold, Dfields2keep, Dfields2keep3)
            If FeatClass Is Nothing Then
                message.AddError(2, My.Resources.strErrorSplitNoResult & toolname & toolType)
                bVerbose = DialogHelper.WriteLog(ResourceLoader.GetString(54021), toolname, True)
                DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                bVerbose = DialogHelper.WriteLog(My.Resources.strGPREndOk, toolname, True)
                bVerbose = DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
            End If

        Catch ex As Exception
            ' Any exception adds one error with its description. The log is closed only if it was
            ' opened earlier in this run.
            message.AddError(2, My.Resources.strGPREExecuteError & Err.Description)
            If bLogOpen Then DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
            Exit Sub
        End Try

    End Sub
#End Region

End Class
End Namespace
