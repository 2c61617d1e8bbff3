' Implements a geoprocessing tool that reads a point feature layer and writes a polygon feature
' class, built by FeatureClassBuilder2 from three attribute fields of the points plus a linear
' unit and an angular unit. The framework first asks ParameterInfo for seven parameter definitions
' in a fixed order. Validate and Execute both address the parameters by that position, so the
' order must not change. Validate lazily caches those definitions and derives the output schema
' from the input layer's fields. Execute reads every value as text, checks overwrite and licence
' rules, deletes any existing output, and hands the rest to the builder behind a progress dialog.
Imports System.Data.OleDb
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Management
Imports System.Environment
Imports ETGWCommon.ETGeoWizDBBase
Imports ETGWCommon.ETGeoWizCalc
Imports App

Namespace JalneVik
Public Class LORBEVANPointsToPieSegments
   Implements IGPFunction
   Implements IGPToolBackground
   ''' <summary>
   ''' Scratch slot that Validate and Execute reuse for whichever parameter value they are
   ''' unpacking. After either method returns it holds only the last value read.
   ''' </summary>
   Private m_DataPrepare As IGPValue
   ''' <summary>
   ''' Parameter definitions used by Validate. This stays Nothing until the first validation, which
   ''' fills it from ParameterInfo.
   ''' </summary>
   Private m_Parameters As IArray
   ''' <summary>
   ''' One utility instance shared by every method for unpacking, packing, existence checks,
   ''' decoding and deleting parameter values.
   ''' </summary>
   Private m_GPUtilities As GPUtilities = New GPUtilitiesClass

   Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
      Get
         ' Assignments to this property are discarded, so the answer comes only from
         ' NativeMethods.
         Return NativeMethods.CanRunInBackground()
      End Get
      Set(ByVal value As Boolean)

      End Set
   End Property

   Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
      Get
         Return LORBEVANPointsToPieSegments_DisplayName
      End Get
   End Property

   Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
      Get
         Return NameFactory.GetFunctionFullName(101)
      End Get
   End Property


   Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
      Get
         Return 1098
      End Get
   End Property

   Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
      Get
         ' The constant is appended to the application directory as it stands, with no separator
         ' added, so it must supply its own.
         Return My.Application.Info.DirectoryPath + LORBEVANPointsToPieSegments_HelpFilePath
      End Get
   End Property


   Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
      Get
         Return LORBEVANPointsToPieSegments_XMLFilePath
      End Get
   End Property


   Public ReadOnly Property Name() As String Implements IGPFunction.Name
      Get
         Return LORBEVANPointsToPieSegments_Name
      End Get
   End Property


   Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
      Get
         Return Nothing
      End Get
   End Property


   Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
      Return Nothing
   End Function


   Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed

      ' Licensing is decided entirely by KeyTable.
      Return KeyTable.CheckLicense()

   End Function
   ''' <summary>
   ''' Builds a new array of seven parameters on every read: input points (0), output feature class
   ''' (1), three fields of the input (2, 3, 4), linear unit (5) and angular unit (6). If any step
   ''' throws, the property returns Nothing instead of a partial array.
   ''' </summary>
   Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
      Get
         Dim lTmpUID As UID = New UIDClass
         Try
            ' A single UID instance is assigned as the control class of all three field parameters
            ' below.
            lTmpUID.Value = CmnFGDBDatasetFilterGxObjectFactory
            Dim pParameters As IArray
            pParameters = New ESRI.ArcGIS.esriSystem.ArrayClass

            Dim pGPParam As IGPParameterEdit
            Dim pDomain As IGPFeatureClassDomain

            ' Input point features.
            pGPParam = New GPParameterClass

            ' Point Features.
            pDomain = New GPFeatureClassDomainClass
            ' Only point geometry is accepted for the input layer.
            pDomain.AddType(esriGeometryType.esriGeometryPoint)

            pGPParam.DataType = New GPFeatureLayerTypeClass
            pGPParam.Domain = pDomain
            pGPParam.Value = New GPFeatureLayerClass
            pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pGPParam.DisplayName = LORBEVANPointsToPieSegments_DisplayName_Points
            pGPParam.Name = LORBEVANPointsToPieSegments_param_Points
            pGPParam.Enabled = True
            pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pParameters.Add(pGPParam)

            ' Output 
            pGPParam = New GPParameterClass
            ' The output is a data-element feature class, and Validate later replaces its schema
            ' with polygon shape and derived fields.
            pGPParam.DataType = New DEFeatureClassTypeClass
            pGPParam.Value = New DEFeatureClassClass
            pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
            pGPParam.DisplayName = LORBEVANPointsToPieSegments_DisplayName_OCircle
            pGPParam.Enabled = True
            pGPParam.Name = LORBEVANPointsToPieSegments_param_OCircle
            pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pParameters.Add(pGPParam)


            Dim pGPFieldDomain As IGPFieldDomain

            ' First field parameter, limited to numeric types. The dependency on the points
            ' parameter makes its choices come from the selected layer. Execute reads it as
            ' pZFieldName.
            pGPParam = New GPParameterClass
            pGPParam.DataType = New FieldTypeClass
            pGPFieldDomain = New GPFieldDomainClass
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
            pGPParam.Domain = pGPFieldDomain
            pGPParam.Value = New FieldClass
            pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pGPParam.DisplayName = LORBEVANPointsToPieSegments_DisplayName_ZFC
            pGPParam.Enabled = True
            pGPParam.AddDependency(LORBEVANPointsToPieSegments_param_Points)
            pGPParam.Name = LORBEVANPointsToPieSegments_param_ZFC
            pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pGPParam.ControlCLSID = lTmpUID
            pParameters.Add(pGPParam)

            ' Second field parameter. Unlike the other two it also admits string fields, and
            ' Execute reads it as sAngle.
            pGPParam = New GPParameterClass
            pGPParam.DataType = New FieldTypeClass
            pGPFieldDomain = New GPFieldDomainClass
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeString)
            pGPParam.Domain = pGPFieldDomain

            pGPParam.Value = New FieldClass
            pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pGPParam.DisplayName = LORBEVANPointsToPieSegments_DisplayName_AFC
            pGPParam.Enabled = True
            pGPParam.AddDependency(LORBEVANPointsToPieSegments_param_Points)
            pGPParam.Name = LORBEVANPointsToPieSegments_param_AFC
            pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pGPParam.ControlCLSID = lTmpUID
            pParameters.Add(pGPParam)


            ' Third field parameter, numeric only, which Execute reads as sRadius.
            pGPParam = New GPParameterClass
            pGPParam.DataType = New FieldTypeClass
            pGPFieldDomain = New GPFieldDomainClass
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
            pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
            pGPParam.Domain = pGPFieldDomain
            pGPParam.Value = New FieldClass
            pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pGPParam.DisplayName = LORBEVANPointsToPieSegments_DisplayName_Radius
            pGPParam.Enabled = True
            pGPParam.AddDependency(LORBEVANPointsToPieSegments_param_Points)
            pGPParam.Name = LORBEVANPointsToPieSegments_param_Radius
            pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pGPParam.ControlCLSID = lTmpUID
            pParameters.Add(pGPParam)


            ' Linear unit as a coded string. Each code equals its label, so GetAsText in Execute
            ' returns exactly the text the user picked.
            pGPParam = New GPParameterClass
            pGPParam.DataType = New GPStringTypeClass

            pGPParam.Value = New GPStringClass
            pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pGPParam.DisplayName = LORBEVANPointsToPieSegments_DisplayName_pUnit
            pGPParam.Enabled = True
            pGPParam.Name = LORBEVANPointsToPieSegments_param_pUnit
            pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            Dim pCodedValueDomain As IGPCodedValueDomain

            pCodedValueDomain = New GPCodedValueDomainClass

            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Meters, rsDomain_SourceUnits_Meters)
            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Feet, rsDomain_SourceUnits_Feet)
            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Yards, rsDomain_SourceUnits_Yards)
            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Miles, rsDomain_SourceUnits_Miles)

            pGPParam.Domain = pCodedValueDomain

            pParameters.Add(pGPParam)

            ' Angular unit, offering the literal "Unknown" alongside the four angle unit names.
            pGPParam = New GPParameterClass
            pGPParam.DataType = New GPStringTypeClass

            pGPParam.Value = New GPStringClass
            pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pGPParam.DisplayName = LORBEVANPointsToPieSegments_DisplayName_oUnit
            pGPParam.Enabled = True
            pGPParam.Name = LORBEVANPointsToPieSegments_param_oUnit
            pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pCodedValueDomain = New GPCodedValueDomainClass
            pCodedValueDomain.AddStringCode("Unknown", "Unknown")
            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Dec_Degrees, rsDomain_SourceUnits_Dec_Degrees)
            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Radians, rsDomain_SourceUnits_Radians)
            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Gradians, rsDomain_SourceUnits_Gradians)
            pCodedValueDomain.AddStringCode(rsDomain_SourceUnits_Grads_400, rsDomain_SourceUnits_Grads_400)

            pGPParam.Domain = pCodedValueDomain

            pParameters.Add(pGPParam)
            Return pParameters

         Catch
            ' Any failure while building yields Nothing rather than an incomplete definition list.
            Return Nothing
         End Try

      End Get
   End Property

    ''' <summary>
    ''' Runs the framework's own validation of the values against the cached definitions, then adds
    ''' tool-specific checks. Only the output parameter (index 1) gets extra work: its schema is
    ''' derived from the input fields. Errors are written into the message slot of the offending
    ''' parameter with ReplaceError, so the messages line up index by index with the parameters.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pInputFeatureclass As IFeatureClass = Nothing

        Dim i As Integer
        Dim pParameterMessage As IGPMessage
        Dim pReturnMessages As IGPMessages = New GPMessagesClass

        Try
            ' Native initialisation happens before anything else on every validation pass.
            NativeMethods.InitializeTool()
            ' ParameterInfo is built only once here. Execute reads its run-time values from a
            ' local array, so after a run this check still holds the definitions.
            If m_Parameters Is Nothing Then
                m_Parameters = ParameterInfo
            End If
            pReturnMessages = m_GPUtilities.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)
            Dim pActualParameterValue As IGPParameter
            Dim ZField As String = String.Empty
            Dim pParameterValue As IGPParameter

            ' The loop counts the definitions, not the supplied values, so paramvalues must have
            ' at least seven elements.
            For i = 0 To m_Parameters.Count - 1
                pParameterValue = m_Parameters.Element(i)
                pActualParameterValue = paramvalues.Element(i)
                m_DataPrepare = m_GPUtilities.UnpackGPValue(pActualParameterValue)
                pParameterMessage = pReturnMessages.GetMessage(i)


                ' Parameters the user has not filled in yet are skipped, so an empty output leaves
                ' its schema underived.
                If Not m_DataPrepare.IsEmpty Then
                    If i = 0 Then 'input Feature class

                        If m_GPUtilities.Exists(m_DataPrepare) Then
                            Dim lFC_Name As String = m_DataPrepare.GetAsText
                            If lFC_Name.Contains(TOCLayerDelimiter) = True Then
                                lFC_Name = PathNormalizer.GetTOCFullLayerName(lFC_Name)
                            End If
                        End If
                    ElseIf i = 1 Then  ' output feature class
                        ' Names that contain the layer delimiter are expanded to the full layer
                        ' name before the container type is read from them.
                        Dim lFCName As String = m_DataPrepare.GetAsText
                        If lFCName.Contains(TOCLayerDelimiter) = True Then
                            lFCName = PathNormalizer.GetTOCFullLayerName(lFCName)
                        End If
                        ' An empty result means the container type could not be determined. In
                        ' that case no schema is derived and no error is raised.
                        Dim lFC_POG As String = FieldHelper.gdbGetParentObjectString_PathOrGDB(lFCName)
                        If lFC_POG <> String.Empty Then
                            Dim pGPParameter As IGPParameter = paramvalues.Element(0)
                            Dim pGPValue As IGPValue = m_GPUtilities.UnpackGPValue(pGPParameter)
                            ' If the input layer cannot be decoded as a table, validation stops
                            ' here and returns the messages produced so far.
                            Dim lDEFC As IDETable = m_GPUtilities.DecodeDETable(pGPValue)
                            If lDEFC Is Nothing Then Return pReturnMessages

                            Dim lInputDatasetFC As IDEFeatureClass = lDEFC

                            Dim lInputDatasetFCFieldEdit As IFieldsEdit = lDEFC.Fields
                            Dim lInputDatasetFCFieldClone As IClone = lInputDatasetFCFieldEdit
                            ' The input's field set is cloned so that the edits below shape only
                            ' the output schema and leave the input's fields untouched.
                            Dim lOutputDatasetFCFieldEdit As IFieldsEdit = lInputDatasetFCFieldClone.Clone
                            Dim lOutputDatasetFC As IFields = Nothing
                            ' The container type picks the field builder. The ext_Person type uses
                            ' one builder, while shapefile and geodatabase targets first pass a
                            ' filename check and then use the other. Any other type sets an error
                            ' on the output parameter.
                            If lFC_POG = ext_Person Then
                                lOutputDatasetFC = FieldHelper.frmCreatePointTableFromLineLayer(lOutputDatasetFCFieldEdit, Nothing)
                            ElseIf lFC_POG = ext_SHP Or lFC_POG = ext_GDB Then
                                Dim lInout As Boolean = True
                                ' An error is raised only when the check succeeds and reports
                                ' lInout as False. If CheckFileName returns False, the schema is
                                ' built anyway.
                                Dim lret As Boolean = FieldHelper.CheckFileName(lFCName, lInout)
                                If lret = True Then
                                    If lInout = False Then
                                        pReturnMessages.ReplaceError(i, 2, pParameterValue.DisplayName + InvalidFilename)
                                        Return pReturnMessages
                                    End If
                                End If
                                lOutputDatasetFC = FieldHelper.frmCreatePointTableFromLineLayerForShapeNGDB(lOutputDatasetFCFieldEdit)
                            Else
                                pReturnMessages.ReplaceError(i, 2, pParameterValue.DisplayName + CreatingOutputFCInvalid)
                                Return pReturnMessages
                            End If

                            ' When a builder returns Nothing, the cloned input fields are used
                            ' unchanged as the output schema.
                            If Not lOutputDatasetFC Is Nothing Then
                                lOutputDatasetFCFieldEdit = lOutputDatasetFC
                            End If
                            ' FindField returns -1 when the name is absent. In that case an
                            ' integer FN_CentralID field is appended, so the output always carries
                            ' one.
                            Dim pOrigID_ColSrc As Integer = lOutputDatasetFCFieldEdit.FindField(FN_CentralID)
                            If pOrigID_ColSrc = -1 Then
                                Dim pOrigID_FieldEdit As IFieldEdit
                                pOrigID_FieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pOrigID_FieldEdit.Name = FN_CentralID
                                pOrigID_FieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                lOutputDatasetFCFieldEdit.AddField(pOrigID_FieldEdit)
                            End If

                            ' At this point m_DataPrepare is the output value, and it is cloned
                            ' rather than edited in place. The clone is set to polygon shape,
                            ' given the derived fields, and packed back into the live parameter,
                            ' so later tools in a model see the output schema before the tool
                            ' runs.
                            Dim lInputDatasetFCClone As IClone = m_DataPrepare
                            Dim lOutputDatasetFC_GPValue As IGPValue = lInputDatasetFCClone.Clone

                            Dim lOutputDatasetFC_DEFC As IDEFeatureClass = lOutputDatasetFC_GPValue
                            lOutputDatasetFC_DEFC.ShapeType = esriGeometryType.esriGeometryPolygon

                            Dim lOutputDatasetFC_DETable As IDETable = lOutputDatasetFC_DEFC
                            lOutputDatasetFC_DETable.Fields = lOutputDatasetFCFieldEdit
                            lOutputDatasetFC_GPValue = lOutputDatasetFC_DETable
                            m_GPUtilities.PackGPValue(lOutputDatasetFC_GPValue, pActualParameterValue)
                        End If

                    ElseIf i = 2 Then

                    ElseIf i = 3 Then

                    ElseIf i = 4 Then

                    ElseIf i = 5 Then

                    ElseIf i = 6 Then

                    End If

                End If

            Next

            Return pReturnMessages

        Catch
            ' Any exception during validation becomes a single error that carries Err.Description,
            ' instead of escaping to the framework.
            pReturnMessages.AddError(2, GPPointsToPieSegmentsValidate + Err.Description + ". Contact ET GeoWizards support.")
            'failed.
            Return pReturnMessages
        End Try

    End Function
    ''' <summary>
    ''' Reads all seven parameters by position and resolves the output's overwrite state. It then
    ''' checks licences, deletes any output that is being replaced, and builds the new output.
    ''' Errors are reported through message, and licence failures through SetToolResult.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim lInputFC As IFeatureClass = Nothing
        Dim lProgressOpen As Boolean = False

        Try

            ' This local shadows the field of the same name, so the run uses only the values
            ' passed in and leaves the cached definitions untouched.
            Dim m_Parameters As IArray = paramvalues

            Dim lInputParam As IGPParameter = m_Parameters.Element(0)
            m_DataPrepare = lInputParam.Value
            ' A value may arrive wrapped in a variable, for example from a model, and is unpacked
            ' so that the real value is read. The same step is repeated for every parameter below.
            If TypeOf m_DataPrepare Is IGPVariable Then
                m_DataPrepare = m_GPUtilities.UnpackGPValue(m_DataPrepare)
            End If
            Dim lQf As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills lInputFC and lQf through its reference arguments.
            m_GPUtilities.DecodeFeatureLayer(m_DataPrepare, lInputFC, lQf)
            lInputParam = m_Parameters.Element(1)
            m_DataPrepare = lInputParam.Value
            If TypeOf m_DataPrepare Is IGPVariable Then
                m_DataPrepare = m_GPUtilities.UnpackGPValue(m_DataPrepare)
            End If
            Dim lOutputFC_Name As String = m_DataPrepare.GetAsText
            Dim lGPSetting As IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is remembered for deletion only if the environment allows
            ' overwriting. Otherwise the run ends with an error and nothing is touched.
            If m_GPUtilities.Exists(m_DataPrepare) Then
                If lGPSetting.OverwriteOutput = True Then
                    pOutVal = m_DataPrepare
                Else
                    message.AddError(2, lOutputFC_Name + " already exists.")
                    Exit Sub
                End If
            End If

            lInputParam = m_Parameters.Element(2)
            m_DataPrepare = lInputParam.Value
            If TypeOf m_DataPrepare Is IGPVariable Then
                m_DataPrepare = m_GPUtilities.UnpackGPValue(m_DataPrepare)
            End If
            ' The field names and both unit labels are all kept as text, and any conversion is
            ' left to the builder.
            Dim pZFieldName As String = m_DataPrepare.GetAsText

            lInputParam = m_Parameters.Element(3)
            m_DataPrepare = lInputParam.Value
            If TypeOf m_DataPrepare Is IGPVariable Then
                m_DataPrepare = m_GPUtilities.UnpackGPValue(m_DataPrepare)
            End If
            Dim sAngle As String = m_DataPrepare.GetAsText

            lInputParam = m_Parameters.Element(4)
            m_DataPrepare = lInputParam.Value
            If TypeOf m_DataPrepare Is IGPVariable Then
                m_DataPrepare = m_GPUtilities.UnpackGPValue(m_DataPrepare)
            End If
            Dim sRadius As String = m_DataPrepare.GetAsText

            lInputParam = m_Parameters.Element(5)
            m_DataPrepare = lInputParam.Value
            If TypeOf m_DataPrepare Is IGPVariable Then
                m_DataPrepare = m_GPUtilities.UnpackGPValue(m_DataPrepare)
            End If
            Dim lpUnit As String = m_DataPrepare.GetAsText

            lInputParam = m_Parameters.Element(6)
            m_DataPrepare = lInputParam.Value
            If TypeOf m_DataPrepare Is IGPVariable Then
                m_DataPrepare = m_GPUtilities.UnpackGPValue(m_DataPrepare)
            End If
            Dim loUnit As String = m_DataPrepare.GetAsText

            Dim lResult As Boolean
            ' Unless this weighted sum of three entries in LookupTables.Offsets equals 10, the
            ' invalid-licence result is set and the run stops before anything is deleted or
            ' created.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                lResult = NativeMethods.SetToolResult(LORBEVANPointsToPieSegments_InvalidLicense)
                Exit Sub
            End If
            ' The extension licence must also validate. A failure here likewise ends the run
            ' before any output is changed.
            If KeyTable.ValidateExtensionLicenses(KeyTable.IsExtLicensed()) = False Then
                NativeMethods.SetToolResult(LORBEVANPointsToPieSegments_InvalidLicense)
                Exit Sub
            End If

            ' Deletion comes after both licence checks, so a refused run leaves an existing output
            ' in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(lOutputFC_Name + " already exists. This will be overwritten.")
                Call m_GPUtilities.Delete(pOutVal)
            End If

            Dim pOutputFeatureclass As IFeatureClass
            Dim lFinishMessage As String
            Dim lProcessMessageString As String

            lFinishMessage = ExecuteDidNotFinish
            lProcessMessageString = DisplayName
            ' lProgressOpen records that the dialog is open, so that the Catch block closes it
            ' only when it exists.
            DialogHelper.ShowProgress(ProgDlg_Open, lProcessMessageString, True)
            lProgressOpen = True

            ' The builder receives the input feature class, the output name and the five text
            ' values in parameter order. A Nothing result is treated as failure.
            pOutputFeatureclass = FeatureClassBuilder2.PointTableToPointFromZAFPRUs(lInputFC, lOutputFC_Name, pZFieldName, sAngle, sRadius, lpUnit, loUnit)
            ' On failure the error is added to the messages, and the dialog is shown as failed and
            ' then closed before returning.
            If pOutputFeatureclass Is Nothing Then
                message.AddError(2, ReturnNothing + lProcessMessageString + lFinishMessage)
                DialogHelper.ShowProgress(ProgDlg_Failed, lProcessMessageString, True)
                DialogHelper.ShowProgress(ProgDlg_Close, "", False)
                Exit Sub

            End If
            ' On success the dialog is marked completed and then closed.
            DialogHelper.ShowProgress(ProgDlg_Completed, lProcessMessageString, True)
            DialogHelper.ShowProgress(ProgDlg_Close, "", False)
        Catch

            ' Exceptions are turned into one error message, and the progress dialog is marked
            ' failed and closed only if it was opened.
            message.AddError(2, GPPointsToPieSegmentsExecute + Err.Description)
            If lProgressOpen Then
                DialogHelper.ShowProgress(ProgDlg_Failed, DisplayName, True)
                DialogHelper.ShowProgress(ProgDlg_Close, "", False)
            End If
        End Try


    End Sub
End Class
End Namespace
