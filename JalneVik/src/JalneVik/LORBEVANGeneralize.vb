' Defines an ArcGIS geoprocessing tool that takes a polyline feature layer, an output feature
' class and a maximum deviation, and passes them to FeatureClassBuilder.GeneralizeFeatures to
' build the output. ParameterInfo builds the three parameter definitions. Validate caches those
' definitions in m_pParams, runs the framework's internal validation, then adjusts messages per
' parameter; for the output it rewrites the schema as the input's fields plus transformation
' fields and a MaxDevi field. Execute reads the runtime values by position (0 input, 1 output, 2
' deviation), so that order must stay in step with ParameterInfo. m_inValue is reused as scratch
' for whichever value is being unpacked at the moment.
Imports System
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ETGWCommonApp
Imports NorlaTro
Imports App
Namespace JalneVik
''' <summary>
''' Implements IGPFunction so the geoprocessing framework can describe, validate and run the tool,
''' and IGPToolBackground so it can ask whether the tool may run in the background.
''' </summary>
Public Class LORBEVANGeneralize
  Implements IGPFunction, IGPToolBackground

  ''' <summary>
  ''' Scratch slot overwritten at each step of Validate and Execute; it carries no meaning from one
  ''' call to the next.
  ''' </summary>
  Private m_inValue As IGPValue
  ''' <summary>
  ''' Parameter definitions, built lazily on the first Validate and reused afterwards. Execute hides
  ''' this field behind a local of the same name that holds the runtime values.
  ''' </summary>
  Private m_pParams As IArray
  ''' <summary>
  ''' One utilities object per tool instance, used for unpacking, packing, decoding, existence
  ''' checks and deletion.
  ''' </summary>
  Private m_pGPUtilities As IGPUtilities = New GPUtilitiesClass

  Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
    Get
      CanRunInBackground = NativeMethods.EnableStopExecutionOfToolInMS()
    End Get
    Set(value As Boolean)
    End Set
  End Property

#Region "IGPFunction Implementations"

  Public ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
    Get
      DisplayName = My.Resources.ResETGeoWizTools_ETGeneralizeDisplayname
    End Get
  End Property

  Public ReadOnly Property FullName As IName Implements IGPFunction.FullName
    Get
      ' Index 11 is handed to NameFactory, which returns the name object the framework uses to
      ' identify this tool.
      Const index = 11
      FullName = NameFactory.GetNameObject(index)
    End Get
  End Property
  Public ReadOnly Property HelpContext As Integer Implements IGPFunction.HelpContext
    Get
      HelpContext = 1063
    End Get
  End Property
  Public ReadOnly Property HelpFile As String Implements IGPFunction.HelpFile
    Get
      ' No separator is inserted between the application directory and the resource text, so the
      ' resource itself has to supply it.
      HelpFile = My.Application.Info.DirectoryPath & My.Resources.ResETGeoWizTools_ETGeneralizeHelpFile9
    End Get
  End Property
  Public ReadOnly Property MetadataFile As String Implements IGPFunction.MetadataFile
    Get
      MetadataFile = My.Resources.ResETGeoWizTools_ETGeneralizeMetadata99
    End Get
  End Property
  Public ReadOnly Property Name As String Implements IGPFunction.Name
    Get
      Name = My.Resources.ResETGeoWizTools_ETGeneralize
    End Get
  End Property
  Public ReadOnly Property DialogCLSID As UID Implements IGPFunction.DialogCLSID
    Get
      ' Nothing lets the framework use its default tool dialog.
      DialogCLSID = Nothing
    End Get
  End Property
  Public Function GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
    GetRenderer = Nothing
  End Function
  Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
    IsLicensed = KeyTable.CheckLicensedBase()
  End Function
  Public ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo
    Get
      ' Any failure while building the definitions makes the property return Nothing instead of
      ' throwing.
      Try

        Dim pParameters As IArray = New ArrayClass
        Dim pParam As IGPParameterEdit
        'input table or featurelayer
        pParam = New GPParameter
        Dim pFeatureLayerDom As IGPFeatureClassDomain
        ' The domain limits the input parameter to polyline feature classes.
        pFeatureLayerDom = New GPFeatureClassDomainClass
        'allow only polyline
        pFeatureLayerDom.AddType(esriGeometryType.esriGeometryPolyline)
        pParam.DataType = New GPFeatureLayerType
        pParam.Domain = pFeatureLayerDom
        pParam.Value = New GPFeatureLayer
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = My.Resources.ResETGeoWizTools_PGInpolylineFeatures
        pParam.Name = My.Resources.ResETGeoWizTools_PGInpolylineFeatures9
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParameters.Add(pParam)

        'output line
        pParam = New GPParameter
        ' Validate later replaces this value with a copy that carries the derived output schema.
        pParam.DataType = New DEFeatureClassType
        pParam.Value = New DEFeatureClass
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
        pParam.DisplayName = My.Resources.ResETGeoWizTools_PGOutlineFeatures
        pParam.Name = My.Resources.ResETGeoWizTools_PGOutlineFeatures9
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParameters.Add(pParam)

        'Max deviation
        pParam = New GPParameter
        ' No domain is set on the deviation, so negative values are rejected in Validate instead.
        pParam.DataType = New GPDoubleType
        pParam.Value = New GPDouble
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = My.Resources.ResETGeoWizTools_PGMaxDeviation
        pParam.Name = My.Resources.ResETGeoWizTools_PGMaxDeviation9
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParameters.Add(pParam)

        ' The order of the Add calls fixes indexes 0, 1 and 2, which Validate's Select Case and
        ' Execute rely on.
        ParameterInfo = pParameters
      Catch
        ParameterInfo = Nothing
      End Try
    End Get
  End Property

  Public Function Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
    Dim lIndex As Integer
    Dim pParam As IGPParameter
    Dim pDataType As IGPDataType
    Dim pDomain As IGPDomain
    Dim pGPMessage As IGPMessage
    Dim pGPMessages As IGPMessages = New GPMessagesClass
    Dim pFeatureClass As IFeatureClass = Nothing
    Dim pGPParameter As IGPParameter
    Dim pDETable As IDETable
    Try
      NativeMethods.CheckActivationBase()
      If m_pParams Is Nothing Then
        m_pParams = ParameterInfo
      End If

      ' Framework validation runs first and yields one message per parameter. The loop only
      ' replaces individual messages, so paramvalues, m_pParams and the messages must share the
      ' same indexes.
      pGPMessages = m_pGPUtilities.InternalValidate(m_pParams, paramvalues, updateValues, True, envMgr)
      For lIndex = 0 To m_pParams.Count - 1

        pParam = m_pParams.Element(lIndex)
        pDataType = pParam.DataType
        pDomain = pParam.Domain

        pGPParameter = paramvalues.Element(lIndex)
        m_inValue = m_pGPUtilities.UnpackGPValue(pGPParameter)

        pGPMessage = pGPMessages.GetMessage(lIndex)

        ' Empty values skip the custom checks and keep whatever message internal validation
        ' produced.
        If Not m_inValue.IsEmpty Then
          Select Case lIndex
            Case 0
              If m_pGPUtilities.Exists(m_inValue) Then
                Dim sFullInputFeatureName As String
                sFullInputFeatureName = m_inValue.GetAsText
                If sFullInputFeatureName.Contains(My.Resources.ResourceManager.GetString("Constant_ETLayer")) Then
                  sFullInputFeatureName = PathNormalizer.ModifyLayerName(sFullInputFeatureName)
                End If
              End If
            Case 1
              Dim sFeatureName As String
              Dim sGeometryType As String
              sFeatureName = m_inValue.GetAsText
              If sFeatureName.Contains(My.Resources.ResourceManager.GetString("Constant_ETLayer")) Then
                sFeatureName = PathNormalizer.ModifyLayerName(sFeatureName)
              End If
              ' An empty geometry type means nothing was found for the output name, and the output
              ' schema is then left unchanged.
              sGeometryType = FieldHelper.SearchForFieldGeometryType(sFeatureName)
              If Not sGeometryType = String.Empty Then

                Dim pParameter As IGPParameter = paramvalues.Element(0)
                Dim pGPVal As IGPValue = m_pGPUtilities.UnpackGPValue(pParameter)
                ' The input is decoded as a DE table so its fields can be copied. If decoding
                ' fails, the loop ends, which also skips the deviation check.
                pDETable = m_pGPUtilities.DecodeDETable(pGPVal)
                If pDETable Is Nothing Then Exit For
                Dim pDEFeatureClass As IDEFeatureClass = CType(pDETable, IDEFeatureClass)
                Dim pFields As IFieldsEdit = CType(pDETable.Fields, IFieldsEdit)
                Dim pClone As IClone
                ' The fields are cloned so that adding fields below doesn't alter the input's
                ' schema object.
                pClone = CType(pFields, IClone)
                Dim pInFields As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)

                Dim pAddFields As IFields = Nothing
                ' Points get point transformation fields, polylines and polygons get line/polygon
                ' fields, and any other type becomes an error on the output parameter.
                If sGeometryType = GEOMETRY_POINT Then
                  pAddFields = FieldHelper.AddTransformationFieldsToPointOutputFeatureClass(pInFields, Nothing)
                ElseIf sGeometryType = GEOMETRY_POLYLINE Or sGeometryType = GEOMETRY_POLYGON Then
                  Dim bIsLegacyFeatureClass As Boolean = True
                  ' An output that already has transformation fields is rejected only when the
                  ' helper sets the flag to False; outputs flagged as legacy go on to have fields
                  ' added.
                  If FieldHelper.ContainsLegacyTransformationFields(sFeatureName, bIsLegacyFeatureClass) = True Then
                    If bIsLegacyFeatureClass = False Then
                      pGPMessages.ReplaceError(lIndex, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & My.Resources.ResETGeoWizTools_ContainsTransformationFields)
                      Exit For
                    End If
                  End If
                  pAddFields = FieldHelper.AddTransformationFieldsToLineOrPolygonOutputFeatureClass(pInFields)
                Else
                  pGPMessages.ReplaceError(lIndex, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & My.Resources.ResETGeoWizTools_NotSupportedGeometryType)
                  Exit For
                End If

                ' The helpers can return Nothing, in which case the cloned input fields are used
                ' as they are.
                If Not pAddFields Is Nothing Then
                  pInFields = CType(pAddFields, IFieldsEdit)
                End If
                ' The MaxDevi integer field is added only when FindField returns -1, which avoids
                ' a duplicate field.
                Dim intMaxDevi As Long = pInFields.FindField(My.Resources.ResETGeoWizTools_MaxDevi)
                If intMaxDevi = -1 Then
                  Dim pFieldEdit As IFieldEdit = New Field
                  pFieldEdit.Name = My.Resources.ResETGeoWizTools_MaxDevi
                  pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                  pInFields.AddField(pFieldEdit)
                End If

                Dim pclone2 As IClone
                ' The output value is cloned and given the input's shape type and the new fields.
                ' It is then packed back into paramvalues(1), so the framework sees the derived
                ' schema.
                pclone2 = CType(m_inValue, IClone)
                Dim pOutputGPValue As IGPValue = CType(pclone2.Clone, IGPValue)
                Dim pDEFeatureClass2 As IDEFeatureClass
                pDEFeatureClass2 = CType(pOutputGPValue, IDEFeatureClass)
                pDEFeatureClass2.ShapeType = pDEFeatureClass.ShapeType
                pDETable = CType(pDEFeatureClass2, IDETable)
                pDETable.Fields = CType(pInFields, IFields)

                pOutputGPValue = CType(pDETable, IGPValue)
                m_pGPUtilities.PackGPValue(pOutputGPValue, pGPParameter)
              End If
            Case 2
              ' The deviation text is converted to Double: 0 passes, -0.5 is flagged, and
              ' non-numeric text throws into the Catch block.
              If CType(m_inValue.GetAsText, Double) < 0 Then
                pGPMessages.ReplaceError(lIndex, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & My.Resources.ResETGeoWizTools_PGMaxDeviationError)
              End If
          End Select
        End If
      Next
      Validate = pGPMessages
      Exit Function
    Catch
      ' Any exception adds an error with code 2 and returns the messages collected up to that
      ' point.
      pGPMessages.AddError(2, My.Resources.ResetGeneral_ErrorOccurred & Err.Description & My.Resources.ResETGeoWizTools_SubInValidate)
      Validate = pGPMessages
    End Try
  End Function
  Public Sub Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager, message As IGPMessages) Implements IGPFunction.Execute
    Dim dMaxDevi As Double
    Dim pFeatureClass As IFeatureClass = Nothing
    Dim bProgressOpen As Boolean = False
    Try
      ' From here on a local m_pParams holds the runtime values; the field keeps the definitions
      ' built by ParameterInfo.
      Dim m_pParams As IArray = paramvalues

      ' The input layer is decoded into its feature class and definition query.
      Dim pInFeatureLayerGPParameter As IGPParameter = CType(m_pParams.Element(0), IGPParameter)
      m_inValue = pInFeatureLayerGPParameter.Value

      Dim sFullInputFeatureName As String

      Dim pDefQuery As IQueryFilter
      pDefQuery = Nothing

      ' Values can arrive as variables and must be unpacked before they are decoded or read as
      ' text.
      If TypeOf m_inValue Is IGPVariable Then m_inValue = m_pGPUtilities.UnpackGPValue(m_inValue)
      m_pGPUtilities.DecodeFeatureLayer(m_inValue, pFeatureClass, pDefQuery)
      'Decode featurelayer to get the provided name of the feature
      Dim pInFeatureClassGPParameter As IGPParameter = CType(m_pParams.Element(1), IGPParameter)
      m_inValue = pInFeatureClassGPParameter.Value
      If TypeOf m_inValue Is IGPVariable Then m_inValue = m_pGPUtilities.UnpackGPValue(m_inValue)
      'Values into variables
      sFullInputFeatureName = m_inValue.GetAsText
      Dim pGPEnvironmentManager As IGeoProcessorSettings = envMgr

      Dim pOutVal As IGPValue = Nothing
      ' An existing output is remembered for deletion only when overwriting is on. Otherwise the
      ' tool reports an error and stops before anything is changed.
      If m_pGPUtilities.Exists(m_inValue) Then
        If pGPEnvironmentManager.OverwriteOutput = True Then
          pOutVal = m_inValue
        Else
          message.AddError(2, sFullInputFeatureName & My.Resources.ResETGeoWizTools_AlreadyExists)
          Exit Sub
        End If
      End If

      Dim pMaxDevi As IGPParameter = CType(m_pParams.Element(2), IGPParameter)
      m_inValue = pMaxDevi.Value
      If TypeOf m_inValue Is IGPVariable Then m_inValue = m_pGPUtilities.UnpackGPValue(m_inValue)
      ' Non-numeric deviation text throws and is reported by the Catch block.
      dMaxDevi = CType(m_inValue.GetAsText, Double)
      ' If this sum of three LookupTables.Offsets entries differs from 10, the message from
      ' resource 148 is shown and the tool stops without output.
      If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
        Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
        Exit Sub
      End If

      ' A second licensing gate. It runs before any deletion, so an existing output survives a
      ' failed check.
      If Not KeyTable.EnableStopExecutionOfToolInMS(KeyTable.GetGeodatabaseHex()) Then
        Call NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
        Exit Sub
      End If

      ' The old output is deleted only after both gates have passed, just before the new one is
      ' built.
      If pOutVal IsNot Nothing Then
        message.AddWarning(sFullInputFeatureName & My.Resources.ResETGeoWizTools_CanBeOverwrute)
        m_pGPUtilities.Delete(pOutVal)
      End If

      Dim pOutputname As String
      pOutputname = ResourceLoader.GetString(155425)
      Dim sInputFeatureName As String
      ' The status bar label uses the tool's display name, not a feature class name.
      sInputFeatureName = DisplayName

      Call DialogHelper.SetTextToStatusbar(My.Resources.ResETGeoWizTools_PGDisplayname, sInputFeatureName, True)
      ' The flag lets the Catch block reset the status bar only once it has actually been set.
      bProgressOpen = True

      Dim pOutputContourlayer As IFeatureClass
      ' The generalization receives the input class, the output name, the deviation and the
      ' PGUseEqualMaxDev resource text; a Nothing result counts as failure.
      pOutputContourlayer = FeatureClassBuilder.GeneralizeFeatures(pFeatureClass, sFullInputFeatureName, dMaxDevi, My.Resources.ResETGeoWizTools_PGUseEqualMaxDev)
      If pOutputContourlayer Is Nothing Then
        message.AddError(2, My.Resources.ResETGeoWizTools_CouldNotBeGenerals & sInputFeatureName & pOutputname)
        ' On failure the status bar first shows resource 54021's text, then is cleared before the
        ' tool exits.
        Call DialogHelper.SetTextToStatusbar(ResourceLoader.GetString(54021), sInputFeatureName, True)
        Call DialogHelper.SetTextToStatusbar(My.Resources.ResETGeoWizTools_ETConvolveDisplayname, "", False)
        Exit Sub
      Else
        Call DialogHelper.SetTextToStatusbar(My.Resources.ResETGeoWizTools_FINISHED, sInputFeatureName, True)
      End If

      ' Clears the status bar after a successful run.
      Call DialogHelper.SetTextToStatusbar(My.Resources.ResETGeoWizTools_ETConvolveDisplayname, "", False)
      Exit Sub
    Catch
      ' Exceptions are reported as an error with code 2, and the status bar is cleared if it had
      ' been set.
      message.AddError(2, My.Resources.ResetGeneral_MacroError & Err.Description)
      If bProgressOpen Then Call DialogHelper.SetTextToStatusbar(My.Resources.ResETGeoWizTools_ETConvolveDisplayname, "", False)
      Exit Sub
    End Try
  End Sub

#End Region

End Class
End Namespace
