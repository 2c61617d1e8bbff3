' Defines a geoprocessing tool that merges polygon features sharing the same values in chosen
' fields, with optional per-field statistics. ParameterInfo builds four parameters in a fixed
' order: input polygon layer, output feature class, dissolve-field table and statistic table.
' Validate relies on that order, because it dispatches on the index, and it predicts the output
' schema and corrects table rows as the user edits. Execute reads the same four slots, builds a
' field-to-statistic map, checks licensing and the overwrite setting, and hands the work to
' PolygonGeneralizer.DissolveFeatureClass. The pInValue field is shared scratch state that both
' methods overwrite as they go.
Imports System.IO
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataManagementTools
Imports App


Namespace JalneVik
''' <summary>
''' Implements both the function contract and background support, so the geoprocessing framework can
''' show, validate and run the tool without a custom dialog class.
''' </summary>
Public Class LORBEVANDissolvePolygons
  Implements IGPFunction, IGPToolBackground
  ''' <summary>
  ''' Scratch slot holding the most recently unpacked parameter value. Validate and Execute
  ''' overwrite it on each step, so its content is only meaningful right after the assignment that
  ''' precedes its use.
  ''' </summary>
  Private pInValue As IGPValue
  ''' <summary>
  ''' Cached parameter definitions, filled from ParameterInfo on the first Validate call and reused
  ''' afterwards. InternalValidate compares them with the user's values by position.
  ''' </summary>
  Private pParamc As IArray
  ''' <summary>
  ''' One GPUtilities instance is kept for the object's lifetime and used for unpacking, packing,
  ''' existence checks, decoding and deletion.
  ''' </summary>
  Private pGpUtilc As GPUtilities = New GPUtilitiesClass

  Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
    Get
      ' The getter always defers to NativeMethods and the setter keeps nothing, so whether the
      ' tool runs in the background is never decided by a stored value.
      Return NativeMethods.CanRunInBackground()
    End Get
    Set(ByVal value As Boolean)

    End Set
  End Property

#Region "IGPFunction Interface"
  Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
    Get
      Return ResourceLoader.GetString(51181)
    End Get
  End Property

  Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
    Get
      Return CType(NameFactory.GetGPFunctionFullName(136), IName)
    End Get
  End Property

  Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
    Get
      Return 1044
    End Get
  End Property

  Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
    Get
      ' The help file is located by appending a resource string to the application's install
      ' directory, so the resource text must start with whatever separator that path needs.
      Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
    End Get
  End Property

  Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
    Get
      Return ResourceLoader.GetString(182864)
    End Get
  End Property

  Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
    Get
      Return ResourceLoader.GetString(7267)
    End Get
  End Property

  Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
    Get
      Return Nothing
    End Get
  End Property

  Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
    Return Nothing
  End Function

  Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
    ' The framework consults this before running. It uses a server license check, while Execute
    ' separately checks a standard license key, so both must pass for a run to complete.
    Return KeyTable.IsFromServer2Licensed()
  End Function


  ''' <summary>
  ''' Each get builds a fresh array of four parameter objects. Validate and Execute address them by
  ''' index 0 to 3, so inserting or reordering parameters here means updating every index used
  ''' later. Any exception during construction yields Nothing instead of a partial list.
  ''' </summary>
  Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
    Get
      Dim paramvalues As IArray
      Dim pParam As IGPParameterEdit
      Dim pFCDom As IGPFeatureClassDomain
      Dim pInDomain As IGPFieldDomain
      Dim dialog2 As UID = New UIDClass

      Try
        '**************************
        'Define the CLSID for the ValueTable dialog
        '**************************
        dialog2.Value = ResourceLoader.GetString(158667)

        ' Parameters are appended in order, and their position in this array becomes the index
        ' that Validate's loop and Execute's Element calls depend on.
        paramvalues = New ArrayClass

        '**************************************************
        'Parameter 0 - 'Input Features'
        '**************************************************
        pParam = New GPParameterClass
        pFCDom = New GPFeatureClassDomainClass
        ' Restricting the domain to polygon geometry makes the framework reject point or line
        ' layers before Validate's own checks run.
        pFCDom.AddType(esriGeometryType.esriGeometryPolygon)
        pParam.DataType = New GPFeatureLayerType
        pParam.Domain = pFCDom
        pParam.Value = New GPFeatureLayer
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = ResourceLoader.GetString(153949)
        pParam.Name = ResourceLoader.GetString(153976)
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        paramvalues.Add(pParam)

        '**************************************************
        'Parameter 1 - Output feature class
        '**************************************************
        pParam = New GPParameterClass
        ' The output is a DEFeatureClass value. Validate later replaces its field list and shape
        ' type to describe the expected result schema.
        pParam.DataType = New DEFeatureClassType
        pParam.Value = New DEFeatureClass
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
        pParam.DisplayName = ResourceLoader.GetString(154003)
        pParam.Name = ResourceLoader.GetString(154044)
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        paramvalues.Add(pParam)

        '**************************************************
        'Parameter 2 - Dissolve field
        '**************************************************
        pParam = New GPParameterClass

        Dim pValueTableType As IGPValueTableType
        Dim pDataType As IGPDataType
        Dim pEditedValueTableType As IGPValueTable
        Dim pInUID As UID = New UIDClass
        pInUID.Value = ResourceLoader.GetString(152444)

        ' The dissolve-field parameter is a value table with a single field column. Its type
        ' (pValueTableType) defines the column, and its value (pEditedValueTableType) starts as an
        ' empty table with the same column type.
        pValueTableType = New GPValueTableType
        pDataType = New FieldType
        pInDomain = New GPFieldDomain
        ' Only these six field types can be picked as dissolve keys. Geometry, blob and other
        ' types are excluded here, and Validate separately removes any geometry field that still
        ' slips into the table.
        pInDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
        pInDomain.AddType(esriFieldType.esriFieldTypeInteger)
        pInDomain.AddType(esriFieldType.esriFieldTypeSingle)
        pInDomain.AddType(esriFieldType.esriFieldTypeDouble)
        pInDomain.AddType(esriFieldType.esriFieldTypeString)
        pInDomain.AddType(esriFieldType.esriFieldTypeDate)
        pParam.Domain = pInDomain

        ' The value passed as 10 and the UID are handed to AddDataType as given. The column header
        ' comes from a resource string.
        pValueTableType.AddDataType(pDataType, ResourceLoader.GetString(75831), 10, pInUID)
        pParam.DataType = pValueTableType
        pEditedValueTableType = New GPValueTable
        pEditedValueTableType.AddDataType(pDataType)
        pParam.Value = pEditedValueTableType
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = ResourceLoader.GetString(182915)
        pParam.Enabled = True
        ' Depending on parameter 0's name makes the field picker list the input layer's fields. If
        ' that resource name ever differs from the one given at parameter 0, the dependency
        ' breaks.
        pParam.AddDependency(ResourceLoader.GetString(153976))
        pParam.Name = ResourceLoader.GetString(182946)
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParam.ControlCLSID = dialog2
        paramvalues.Add(pParam)

        '************************************
        'Parameter 3 - Statistic Fields
        '************************************
        pParam = New GPParameterClass

        Dim pInUID2 As UID = New UIDClass
        pInUID2.Value = ResourceLoader.GetString(152444)

        ' The coded domain lists the five allowed statistic codes, each using the same resource
        ' string as both code and display value. Validate later restricts which of these codes
        ' suit numeric and non-numeric fields.
        Dim pCodedValueDomain As IGPCodedValueDomain
        pCodedValueDomain = New GPCodedValueDomain
        With pCodedValueDomain
          .AddStringCode(ResourceLoader.GetString(58231), ResourceLoader.GetString(58231))
          .AddStringCode(ResourceLoader.GetString(114681), ResourceLoader.GetString(114681))
          .AddStringCode(ResourceLoader.GetString(114720), ResourceLoader.GetString(114720))
          .AddStringCode(ResourceLoader.GetString(114705), ResourceLoader.GetString(114705))
          .AddStringCode(ResourceLoader.GetString(114690), ResourceLoader.GetString(114690))
        End With

        ' The composite domain combines two field-type filters with the coded list, one entry per
        ' kind of value that can appear in the two-column statistic table.
        Dim pFieldDomain1 As IGPFieldDomain
        pFieldDomain1 = New GPFieldDomain
        With pFieldDomain1
          .AddType(esriFieldType.esriFieldTypeDouble)
          .AddType(esriFieldType.esriFieldTypeInteger)
          .AddType(esriFieldType.esriFieldTypeSingle)
          .AddType(esriFieldType.esriFieldTypeString)
          .AddType(esriFieldType.esriFieldTypeSmallInteger)
          .AddType(esriFieldType.esriFieldTypeString)
        End With
        Dim pFieldDomain2 As IGPFieldDomain
        pFieldDomain2 = New GPFieldDomain
        With pFieldDomain2
          .AddType(esriFieldType.esriFieldTypeDouble)
          .AddType(esriFieldType.esriFieldTypeInteger)
          .AddType(esriFieldType.esriFieldTypeSingle)
          .AddType(esriFieldType.esriFieldTypeString)
          .AddType(esriFieldType.esriFieldTypeSmallInteger)
        End With

        Dim pCompositeDomain As IGPCompositeDomain
        pCompositeDomain = New GPCompositeDomain
        pCompositeDomain.AddDomain(pFieldDomain1)
        pCompositeDomain.AddDomain(pCodedValueDomain)
        pCompositeDomain.AddDomain(pFieldDomain2)

        Dim pValueTableType2 As IGPValueTableType
        Dim pDataType2 As IGPDataType
        Dim pDataType3 As IGPDataType
        Dim pEditedValueTableType2 As IGPValueTable

        ' The statistic table has two columns: column 0 is an input field, and column 1 is a
        ' string naming the statistic. Validate and Execute read them with GetValue(row, 0) and
        ' GetValue(row, 1).
        pValueTableType2 = New GPValueTableType
        pDataType2 = New FieldType
        pValueTableType2.AddDataType(pDataType2, ResourceLoader.GetString(75831), 10, pInUID2)
        pDataType3 = New GPStringType
        pValueTableType2.AddDataType(pDataType3, ResourceLoader.GetString(158744), 10, pInUID2)

        pParam.DataType = pValueTableType2

        pEditedValueTableType2 = New GPValueTable
        pEditedValueTableType2.AddDataType(pDataType2)
        pEditedValueTableType2.AddDataType(pDataType3)

        pParam.Value = pEditedValueTableType2
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = ResourceLoader.GetString(158767)
        pParam.Enabled = True
        pParam.AddDependency(ResourceLoader.GetString(153976))
        pParam.Name = ResourceLoader.GetString(158812)
        ' Unlike the dissolve fields, this parameter is optional. When it is left empty, Execute
        ' still assigns a default statistic to every editable input field.
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        pParam.ControlCLSID = dialog2
        pParam.Domain = pCompositeDomain

        paramvalues.Add(pParam)

        ParameterInfo = paramvalues
      Catch
        ParameterInfo = Nothing
      End Try
    End Get
  End Property

  ''' <summary>
  ''' Runs framework validation first, then walks the parameters by index and, for each non-empty
  ''' value, applies a parameter-specific step. For index 1 it checks the output folder and writes
  ''' the predicted output schema. For index 2 it drops an unusable dissolve field. For index 3 it
  ''' drops an unusable statistic field or corrects the statistic code. Any exception turns into a
  ''' single error message rather than propagating to the framework.
  ''' </summary>
  Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
    Dim gpMessages As IGPMessages = New GPMessagesClass

    Dim pInField As IField
    Dim pInFieldEdit As IFieldEdit
    Dim pInFieldsClone As IClone
    Dim pInFieldsEdit As IFieldsEdit
    Dim pInFieldsEdit2 As IFieldsEdit
    Dim pInDETable As IDETable
    Dim pInDEFeatureClass As IDEFeatureClass
    Dim pOutValue As IGPValue
    Dim pOutDETable As IDETable
    Dim pOutDEFeatureClass As IDEFeatureClass
    Dim pParam As IGPParameter
    Dim pEditParam As IGPParameter
    Dim pFieldName As String
    Dim pGPString As IGPString
    Dim pFieldValue As IGPValue
    Dim lIndex As Integer
    Dim lRecordIndex As Integer

    Try
      ' The native extension is initialized before any other work so that later helper calls made
      ' during validation can rely on it.
      NativeMethods.InitializeExtension()

      '************************************************************************************************
      'If there are any internal validation errors, return immediately and so that the geoprocessing
      '    dialog will show the errors.
      '************************************************************************************************
      If pParamc Is Nothing Then pParamc = ParameterInfo
      ' InternalValidate returns one message per parameter in the same order as pParamc. The loop
      ' below reads and replaces those messages by the same index, so the two arrays must line up.
      gpMessages = pGpUtilc.InternalValidate(pParamc, paramvalues, updateValues, True, envMgr)

      '************************************************************************************************
      'Determine whether or not the other parameters are valid for this combination of parameters.
      '************************************************************************************************
      Dim lParamCounter As Integer

      ' Iterates over the definition count and reads paramvalues at the same index, which assumes
      ' the caller passes exactly as many values as ParameterInfo defines.
      For lParamCounter = 0 To pParamc.Count - 1
        pEditParam = CType(pParamc.Element(lParamCounter), IGPParameter)
        pParam = CType(paramvalues.Element(lParamCounter), IGPParameter)
        pInValue = pGpUtilc.UnpackGPValue(pParam)
        Dim pGPMessage As IGPMessage = gpMessages.GetMessage(lParamCounter)

        '************************************************************************************************
        ' Parameter 0 - pInValue is  required type = FeatureLayer
        '************************************************************************************************
        If Not (pInValue.IsEmpty) Then
          If lParamCounter = 0 Then
            If pGpUtilc.Exists(pInValue) = True Then
              Dim pInPath As String = pInValue.GetAsText
              If pInPath.Contains(ResourceLoader.GetString(53818)) = True Then
                pInPath = PathNormalizer.RemoveAddingEscapeSequence(pInPath)
              End If
            End If

            '****************************************************************************************
            'Parameter 1 - pInValue is  required type = DEFeatureClass
            '**************************************************************************************** 
          ElseIf lParamCounter = 1 Then
            ' The output path text may contain the marker string from resource 53818. In that case
            ' PathNormalizer strips the escape sequence so the path can be used with the file
            ' system below.
            Dim sOutputFeatureClass As String = pInValue.GetAsText
            If sOutputFeatureClass.Contains(ResourceLoader.GetString(53818)) = True Then
              sOutputFeatureClass = PathNormalizer.RemoveAddingEscapeSequence(sOutputFeatureClass)
            End If

            ' GetFeatureName4Gdb yields a string that is compared with three resource strings
            ' below to pick how the output fields are built. An empty result skips the schema
            ' update entirely.
            Dim lFCName As String = FieldHelper.GetFeatureName4Gdb(sOutputFeatureClass)

            ' The output path itself does not exist yet, so its parent folder is checked instead.
            ' For a path made of a geodatabase folder plus a class name, Parent is the geodatabase
            ' folder.
            Dim diOutputFeaturesWS As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(sOutputFeatureClass)
            diOutputFeaturesWS = diOutputFeaturesWS.Parent

            '******************************************************************************************
            'Checks for validity of directory (for file GDB)
            '******************************************************************************************
            If diOutputFeaturesWS.Exists = True Then
              ' Testing the ReadOnly bit with a bitwise And gives a value above zero only when
              ' that flag is set. An error on the output parameter then ends all further
              ' validation, because of Exit For.
              If (diOutputFeaturesWS.Attributes And FileAttributes.ReadOnly) > 0 Then
                gpMessages.ReplaceError(lParamCounter, 2, pEditParam.DisplayName & ResourceLoader.GetString(74656) & diOutputFeaturesWS.FullName & ResourceLoader.GetString(160261))
                Exit For
              End If
            Else
              ' A missing parent folder is reported as an error on the output parameter, and
              ' validation of the remaining parameters stops.
              gpMessages.ReplaceError(lParamCounter, 2, pEditParam.DisplayName & ResourceLoader.GetString(74656) & diOutputFeaturesWS.FullName & ResourceLoader.GetString(160288))
              Exit For
            End If

            '****************************************************************************************
            'If file geodatabase and does not exist, then cannnot do anything else.
            '****************************************************************************************
            If lFCName <> String.Empty Then
              ' The input layer is read from paramvalues directly, not from pInValue, because
              ' pInValue currently holds the output value.
              Dim pParam0 As IGPParameter = paramvalues.Element(0)
              Dim pParamValue0 As IGPValue = pGpUtilc.UnpackGPValue(pParam0)
              pInDETable = pGpUtilc.DecodeDETable(pParamValue0)
              If pInDETable Is Nothing Then Exit For

              pInDEFeatureClass = pInDETable
              pInFieldsEdit = pInDETable.Fields
              pInFieldsClone = CType(pInFieldsEdit, IClone)
              ' The input field list is cloned so that the dissolved-field helpers and the
              ' count-field insertion below never change the input layer's own schema.
              pInFieldsEdit2 = pInFieldsClone.Clone

              Dim pFields As IFields = Nothing
              ' The builder is chosen by the workspace kind returned above. One value uses the
              ' ESRI-style dissolved fields. Two others use the standard builder after an optional
              ' DBF check. Anything else is reported as an error on the output parameter.
              If lFCName = ResourceLoader.GetString(62093) Then
                pFields = FieldHelper.CreateESRIDissolvedFields(CType(pInFieldsEdit2, IFields), Nothing)
              Else
                If lFCName = ResourceLoader.GetString(66182) Or lFCName = ResourceLoader.GetString(62112) Then
                  Dim bIsValidDBF As Boolean = True
                  ' CanOutputTable sets bIsValidDBF through its ByRef argument. Only when it
                  ' returns True and that flag is False is an error raised. A False return falls
                  ' through to building the standard fields.
                  If FieldHelper.CanOutputTable(sOutputFeatureClass, bIsValidDBF) = True Then
                    If bIsValidDBF = False Then
                      gpMessages.ReplaceError(lParamCounter, 2, pEditParam.DisplayName & ResourceLoader.GetString(155214))
                      Exit For
                    End If
                  End If
                  pFields = FieldHelper.CreateStandardDissolvedFields(CType(pInFieldsEdit2, IFields))
                Else
                  gpMessages.ReplaceError(lParamCounter, 2, pEditParam.DisplayName & ResourceLoader.GetString(155366))
                  Exit For
                End If
              End If
              '******************************************************************************************
              'Set the field names related to GDB feature class to be the same as the input
              '******************************************************************************************
              If Not (pFields Is Nothing) Then pInFieldsEdit2 = pFields

              '******************************************************************************************
              'Add the default Count field.. since geoprocessor requires it
              '******************************************************************************************
              Dim iIndex As Integer
              ' A count field is required in the output. It is added only when FindField returns
              ' -1, so an input that already has a field with that name keeps its own definition
              ' and no duplicate is added.
              iIndex = pInFieldsEdit2.FindField(ResourceLoader.GetString(64580))

              If iIndex = -1 Then
                pInFieldEdit = New FieldClass
                pInFieldEdit.Name = ResourceLoader.GetString(64580)
                pInFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                pInFieldsEdit2.AddField(pInFieldEdit)
              End If

              ' The output value itself, not the input, is cloned, so the packed result keeps the
              ' user's output path while taking the input's shape type and the derived fields.
              pInFieldsClone = pInValue
              pOutValue = CType(pInFieldsClone.Clone, IGPValue)

              pOutDEFeatureClass = pOutValue
              pOutDEFeatureClass.ShapeType = pInDEFeatureClass.ShapeType

              pOutDETable = pOutDEFeatureClass
              pOutDETable.Fields = CType(pInFieldsEdit2, IFields)
              pOutValue = pOutDETable
              ' Packing the edited clone back into the caller's parameter is what exposes the
              ' predicted output schema to the dialog and to any later tools chained on this
              ' output.
              pGpUtilc.PackGPValue(pOutValue, pParam)
            End If
            '****************************************************************************************
            'Parameter 2 - Dissolve Field
            '**************************************************************************************** 
          ElseIf lParamCounter = 2 Then
            ' Parameter 2 is checked against the input layer's fields, so the input is decoded
            ' again here. A non-table input ends the loop without further messages.
            Dim pParam0 As IGPParameter = paramvalues.Element(0)
            Dim pParam1 As IGPParameter = paramvalues.Element(1)
            Dim pParamValue0 As IGPValue = pGpUtilc.UnpackGPValue(pParam0)
            Dim pParamValue1 As IGPValue = pGpUtilc.UnpackGPValue(pParam1)

            Dim sOutputFeatureClass As String = pParamValue1.GetAsText
            If sOutputFeatureClass.Contains(ResourceLoader.GetString(53818)) = True Then
              sOutputFeatureClass = PathNormalizer.RemoveAddingEscapeSequence(sOutputFeatureClass)
            End If

            Dim lFCName As String = FieldHelper.GetFeatureName4Gdb(sOutputFeatureClass)

            pInDETable = pGpUtilc.DecodeDETable(pParamValue0)
            If pInDETable Is Nothing Then Exit For

            pInDEFeatureClass = pInDETable
            pInFieldsEdit = pInDETable.Fields
            pInFieldsClone = CType(pInFieldsEdit, IClone)
            pInFieldsEdit2 = pInFieldsClone.Clone

            ' pInValue holds this parameter's unpacked value table, and removing rows from it
            ' edits the value the dialog shows.
            Dim pValueTable1 As IGPValueTable = pInValue

            '******************************************************************************************
            'Remove the dissolve fields that are missing, not editable or of geometry type.
            '******************************************************************************************
            For lRecordIndex = 0 To pValueTable1.RecordCount - 1
              pFieldValue = pValueTable1.GetValue(lRecordIndex, 0)
              If pFieldValue.IsEmpty Then
                Continue For
              End If
              pFieldName = pFieldValue.GetAsText
              lIndex = pInFieldsEdit2.FindField(pFieldName)
              If lIndex <> -1 Then
                pInField = pInFieldsEdit2.Field(lIndex)
                ' A row is kept only when its field exists in the input, is not a geometry field,
                ' and is editable. Each of the three failing cases removes the row.
                If pInField.Type <> esriFieldType.esriFieldTypeGeometry Then
                  If pInField.Editable = False Then
                    pValueTable1.RemoveRecord(lRecordIndex)
                    Exit For
                  End If
                Else
                  pValueTable1.RemoveRecord(lRecordIndex)
                  Exit For
                End If
              Else
                pValueTable1.RemoveRecord(lRecordIndex)
                Exit For
              End If
            Next
            '****************************************************************************************
            'Parameter 3 - Statistic Fields
            '**************************************************************************************** 
          ElseIf lParamCounter = 3 Then
            Dim pParam0 As IGPParameter = paramvalues.Element(0)
            Dim pParam1 As IGPParameter = paramvalues.Element(1)
            Dim pParamValue0 As IGPValue = pGpUtilc.UnpackGPValue(pParam0)
            Dim pParamValue1 As IGPValue = pGpUtilc.UnpackGPValue(pParam1)

            Dim sOutputFeatureClass As String = pParamValue1.GetAsText
            If sOutputFeatureClass.Contains(ResourceLoader.GetString(53818)) = True Then
              sOutputFeatureClass = PathNormalizer.RemoveAddingEscapeSequence(sOutputFeatureClass)
            End If

            Dim lFCName As String = FieldHelper.GetFeatureName4Gdb(sOutputFeatureClass)

            pInDETable = pGpUtilc.DecodeDETable(pParamValue0)
            If pInDETable Is Nothing Then Exit For

            pInDEFeatureClass = pInDETable
            pInFieldsEdit = pInDETable.Fields
            pInFieldsClone = CType(pInFieldsEdit, IClone)
            pInFieldsEdit2 = pInFieldsClone.Clone

            ' Rows are examined in order. A missing, geometry or non-editable field removes the
            ' row and ends the pass. A usable field instead has its statistic code checked and, if
            ' needed, replaced.
            Dim pValueTable1 As IGPValueTable = pInValue
            Dim sType As String = String.Empty
            Dim pfieldValueIn As IGPValue

            '******************************************************************************************
            'Make sure the statistic type matches the type of the field
            '******************************************************************************************
            For lRecordIndex = 0 To pValueTable1.RecordCount - 1
              pFieldValue = pValueTable1.GetValue(lRecordIndex, 0)
              If pFieldValue.IsEmpty Then
                Continue For
              End If
              pFieldName = pFieldValue.GetAsText
              lIndex = pInFieldsEdit2.FindField(pFieldName)
              If lIndex <> -1 Then
                pInField = pInFieldsEdit2.Field(lIndex)
                If pInField.Type <> esriFieldType.esriFieldTypeGeometry Then
                  If pInField.Editable = False Then
                    pValueTable1.RemoveRecord(lRecordIndex)
                    Exit For
                  End If
                  ' Check if the value assigned is correct
                  pfieldValueIn = pValueTable1.GetValue(lRecordIndex, 1)
                  pGPString = New GPStringClass
                  If pfieldValueIn.IsEmpty Then
                    ' esriFieldType orders SmallInteger, Integer, Single and Double as 0 to 3, so
                    ' a value of Double or less means numeric. String (4) and Date (5) take the
                    ' other branch. An empty statistic gets the numeric default or the non-numeric
                    ' default accordingly.
                    If pInField.Type <= esriFieldType.esriFieldTypeDouble Then ' Is Numeric
                      pGPString.Value = ResourceLoader.GetString(114720)
                    Else
                      pGPString.Value = ResourceLoader.GetString(58231)
                    End If
                    pValueTable1.SetValue(lRecordIndex, 1, pGPString)
                    ' Each automatic correction blanks this parameter's message from
                    ' InternalValidate, so a complaint about the value the user entered is not
                    ' shown after the row has been fixed.
                    gpMessages.ReplaceMessage(lParamCounter, "")
                  Else
                    sType = pfieldValueIn.GetAsText
                    If pInField.Type <= esriFieldType.esriFieldTypeDouble Then ' Is Numeric
                      ' Numeric fields accept three of the five codes (114720, 114705, 114690),
                      ' and any other code is replaced by 114720. For example, an Integer field
                      ' carrying 58231 becomes 114720.
                      If sType <> ResourceLoader.GetString(114720) And sType <> ResourceLoader.GetString(114705) And sType <> ResourceLoader.GetString(114690) Then
                        pGPString.Value = ResourceLoader.GetString(114720)
                        pValueTable1.SetValue(lRecordIndex, 1, pGPString)
                        gpMessages.ReplaceMessage(lParamCounter, "")
                      End If
                    Else
                      ' Non-numeric fields accept only codes 58231 and 114681, and anything else
                      ' becomes 58231. For example, a String field carrying 114720 becomes 58231.
                      If sType <> ResourceLoader.GetString(58231) And sType <> ResourceLoader.GetString(114681) Then
                        pGPString.Value = ResourceLoader.GetString(58231)
                        pValueTable1.SetValue(lRecordIndex, 1, pGPString)
                        gpMessages.ReplaceMessage(lParamCounter, "")
                      End If
                    End If

                  End If ' Else if
                Else
                  pValueTable1.RemoveRecord(lRecordIndex)
                  Exit For
                End If
              Else
                pValueTable1.RemoveRecord(lRecordIndex)
                Exit For
              End If ' If lIndex <> -1 Then
            Next
          End If
        End If
      Next
    Catch
      ' Any failure inside validation is reported as one error built from resource text around
      ' Err.Description, and the messages gathered so far are still returned.
      gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
    End Try
    Return gpMessages
  End Function

  ''' <summary>
  ''' Reads the four parameters in the order ParameterInfo defines, decides whether an existing
  ''' output may be replaced, builds the list of group fields and the field-to-statistic map, and
  ''' calls the dissolver. Every early exit either records an error in message or shows a native
  ''' message. The progress status is closed on both the failure path and the exception path.
  ''' </summary>
  Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, _
    ByVal trackcancel As ITrackCancel, _
    ByVal envMgr As IGPEnvironmentManager, _
    ByVal message As IGPMessages) Implements IGPFunction.Execute

    Dim pInFeatureClass As IFeatureClass = Nothing

    Dim sOutputFC As String
    Dim sGroupFields As List(Of String)
    Dim pOutFeatureClass As IFeatureClass
    Dim pOutField As IField
    Dim pOutputFields As IFields
    Dim sCommand As String = String.Empty

    Dim bProgressOpen As Boolean = False
    Try
      ' This local shadows the class field of the same name, so during Execute all parameter
      ' access goes through the values the framework passed in, not the cached definitions.
      Dim pParamc As IArray = paramvalues
      '*********************************************************************************
      ' Get Parameter 0 - Input Features
      '*********************************************************************************
      Dim pParam As IGPParameter = pParamc.Element(0)
      pInValue = pParam.Value
      ' Values bound to model variables arrive wrapped, so each parameter is unpacked before use.
      ' The same pattern repeats for every parameter below.
      If TypeOf pInValue Is IGPVariable Then pInValue = pGpUtilc.UnpackGPValue(pInValue)

      Dim pQueryFilter As IQueryFilter = Nothing
      ' DecodeFeatureLayer fills pInFeatureClass and pQueryFilter through ByRef arguments, and the
      ' feature class is what the dissolver receives.
      pGpUtilc.DecodeFeatureLayer(pInValue, pInFeatureClass, pQueryFilter)

      pParam = pParamc.Element(1)
      pInValue = pParam.Value
      If TypeOf pInValue Is IGPVariable Then pInValue = pGpUtilc.UnpackGPValue(pInValue)

      sOutputFC = pInValue.GetAsText

      Dim pSettings As IGeoProcessorSettings = envMgr
      '
      ' Check if the file exists. If so then check if overwrite is true. If overwrite if true
      '   then delete the feature class.
      Dim pOutVal As IGPValue = Nothing
      ' An existing output is only remembered here, not deleted. Deletion waits until the license
      ' checks below pass, so a run that stops early leaves the old output in place. Without the
      ' overwrite setting, the run ends with an error.
      If pGpUtilc.Exists(pInValue) Then
        If pSettings.OverwriteOutput = True Then
          pOutVal = pInValue
        Else
          message.AddError(2, sOutputFC & ResourceLoader.GetString(153605))
          Exit Sub
        End If
      End If

      '
      ' Parameter 2 - Dissolve Field
      pParam = pParamc.Element(2)
      pInValue = pParam.Value
      If TypeOf pInValue Is IGPVariable Then pInValue = pGpUtilc.UnpackGPValue(pInValue)

      sCommand = pInValue.GetAsText

      sGroupFields = New List(Of String)

      Dim lCount As Integer
      Dim pValue1 As IGPValue
      Dim pValue2 As IGPValue

      Dim pValueTable As IGPValueTable = pInValue
      ' Rows with an empty field cell are skipped, so sGroupFields holds only named fields, in
      ' table order. Names are taken as given, because Validate has already removed unusable ones.
      If pValueTable.RecordCount > 0 Then
        'Now Check the Field Names
        For lCount = 0 To pValueTable.RecordCount - 1
          pValue1 = pValueTable.GetValue(lCount, 0)
          If pValue1.IsEmpty Then
            Continue For
          End If
          Dim sFieldName As String = pValue1.GetAsText
          sGroupFields.Add(sFieldName)
        Next
      End If

      ' Read in the statistics
      Dim sStatistics As New Dictionary(Of String, String)
      ' Every editable input field starts with the default statistic from resource 58231.
      ' Non-editable fields, which include the system-maintained ones, are never passed to the
      ' dissolver.
      pOutputFields = pInFeatureClass.Fields
      For lCount = 0 To pOutputFields.FieldCount - 1
        pOutField = pOutputFields.Field(lCount)
        If pOutField.Editable = True Then
          sStatistics.Add(pOutField.Name, ResourceLoader.GetString(58231))
        End If
      Next


      pParam = pParamc.Element(3)
      pInValue = pParam.Value
      If TypeOf pInValue Is IGPVariable Then pInValue = pGpUtilc.UnpackGPValue(pInValue)

      Dim pValueTable1 As IGPValueTable = pInValue

      Dim sAddedName As String

      '
      ' By now most of the checking would have been done. Only doing very limited checking
      '
      For lCount = 0 To pValueTable1.RecordCount - 1

        pValue1 = pValueTable1.GetValue(lCount, 0)
        If pValue1.IsEmpty Then
          Continue For
        End If

        sAddedName = pValue1.GetAsText ' Input field
        ' Get the value for the field.
        pValue2 = pValueTable1.GetValue(lCount, 1)
        If pValue2.IsEmpty Then
          Continue For
        End If
        ' So at this stage only assign the fiels
        Dim sFieldValue As String = pValue2.GetAsText
        If sStatistics.ContainsKey(sAddedName) Then
          sStatistics(sAddedName) = sFieldValue
        End If
      Next

      ' The run continues only when twice Offsets(5) plus Offsets(2) plus Offsets(9) equals 10.
      ' Otherwise it shows the same native message as the license failure below and returns
      ' without an error entry in message.
      If ((2 * LookupTables.Offsets(5)) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
        Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
        Exit Sub
      End If

      '*********************************************************************************
      'Check if user has the license to run the function
      '  
      If KeyTable.IsStandardLicensed(KeyTable.GetLicenseKey()) = False Then
        Call NativeMethods.ShowMessage(ResourceLoader.GetString(148))
        Exit Sub
      End If

      ' The existing output is deleted only now, after every check has passed, and a warning
      ' naming the path is added to the messages.
      If pOutVal IsNot Nothing Then
        message.AddWarning(sOutputFC & ResourceLoader.GetString(153542))
        pGpUtilc.Delete(pOutVal)
      End If

      '
      ' Set the status bar message
      Dim sErrorMessage As String
      Dim sCaption As String

      sErrorMessage = ResourceLoader.GetString(155425)
      sCaption = DisplayName
      Call DialogHelper.SetStatus(ResourceLoader.GetString(155480), sCaption, True)
      ' The flag records that a status display was opened, so the Catch block knows whether to
      ' send the closing status call.
      bProgressOpen = True

      ' The dissolver receives the input class, output path, group field names and statistic map,
      ' and returns the new class. Nothing signals failure, which is reported as an error followed
      ' by the two closing status calls.
      pOutFeatureClass = PolygonGeneralizer.DissolveFeatureClass(pInFeatureClass, sOutputFC, sGroupFields, sStatistics)
      If pOutFeatureClass Is Nothing = True Then
        message.AddError(2, ResourceLoader.GetString(153836) & sCaption & sErrorMessage)

        Call DialogHelper.SetStatus(ResourceLoader.GetString(54021), sCaption, True)
        Call DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)
        Exit Sub
      End If
      ' On success the completion status is shown and then the display is closed with the same
      ' call used on the failure paths.
      Call DialogHelper.SetStatus(ResourceLoader.GetString(54127), sCaption, True)
      Call DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)

    Catch
      ' Exceptions become a geoprocessing error built from Err.Description. The status display is
      ' closed only if it was opened before the failure.
      message.AddError(2, ResourceLoader.GetString(167315) & Err.Description)
      If bProgressOpen Then Call DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)
    End Try
  End Sub
#End Region

End Class
End Namespace
