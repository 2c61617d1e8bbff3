' Copies a feature layer into a new feature class while renaming chosen fields and setting their
' length and scale. ParameterInfo defines three parameters in a fixed order: input layer, output
' feature class, and an optional four-column field map that depends on the input. The framework
' calls Validate repeatedly as the user edits. Validate derives the output schema from the input
' fields, fills empty length and scale cells from the source field, and reports bad or repeated
' names. Execute turns the input fields and the map rows into a dictionary from source name to
' "new name, length, scale" text. It then hands that dictionary to FieldHelper.CopyWithFieldMap,
' after the overwrite and run checks pass.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
    ''' <summary>
    ''' The geoprocessing framework drives this class through IGPFunction, reading ParameterInfo and
    ''' then calling Validate and Execute. IGPToolBackground only reports whether the tool may run
    ''' in the background.
    ''' </summary>
    Public Class LORBEVANRedefineFields
        Implements IGPFunction, IGPToolBackground

        ''' <summary>
        ''' Scratch slot that Validate and Execute both use for the unpacked value of the parameter
        ''' in hand. Each method assigns it before reading it, so nothing carries over between
        ''' calls.
        ''' </summary>
        Private v_Value As IGPValue
        ''' <summary>
        ''' Parameter definitions, cached by the first Validate call from ParameterInfo. The
        ''' Validate argument of the same name shadows this field, so Me.paramvalues is the
        ''' definition and the bare name is the framework's current values.
        ''' </summary>
        Private paramvalues As IArray
        ''' <summary>
        ''' Created once per instance and used for unpacking, packing, existence checks, decoding
        ''' and deleting values.
        ''' </summary>
        Private m_gpUtilities As GPUtilities

        Public Sub New()
            m_gpUtilities = New GPUtilities
        End Sub

        ''' <summary>
        ''' The setter discards its value, so the getter's answer comes from
        ''' NativeMethods.CanRunInBackground on every read.
        ''' </summary>
        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                Return NativeMethods.CanRunInBackground()
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
            Get

                Return ResourceLoader.ane(50150)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
            Get

                Dim iNumber As Integer = 131
                Return NameFactory.GetFunctionName(iNumber)

            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1109
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
            Get

                ' Plain string concatenation, so any separator between the application directory
                ' and the file name must come from the resource text.
                Return My.Application.Info.DirectoryPath + ResourceLoader.ane(127195)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return ResourceLoader.ane(168871)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
            Get
                Return ResourceLoader.ane(7088)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the framework to use its default tool dialog.
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

            ' The tool counts as licensed exactly when KeyTable.ff returns True.
            Return KeyTable.ff()
        End Function

        ''' <summary>
        ''' A new array is built on each read. Validate and Execute address the entries by index, so
        ''' the order input (0), output (1), field map (2) must not change. Any exception yields
        ''' Nothing rather than a partial array.
        ''' </summary>
        Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
            Get
                Dim gpParamClassUID As IUID = New UIDClass
                Try
                    ' This UID becomes the field map's ControlCLSID further down.
                    gpParamClassUID.Value = ResourceLoader.ane(158667)
                    Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim in_features As IGPParameterEdit = New GPParameter
                    With in_features
                        .DataType = New GPFeatureLayerType
                        .Value = New GPFeatureLayer
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceLoader.ane(153949)
                        ' The field map names this same resource in AddDependency, which ties its
                        ' field column to this input parameter.
                        .Name = ResourceLoader.ane(153976)
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    parameters.Add(in_features)

                    Dim out_features As IGPParameterEdit = New GPParameter
                    With out_features
                        ' The output is a data-element feature class, so Validate can set its
                        ' ShapeType and Fields before anything exists on disk.
                        .DataType = New DEFeatureClassType
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = ResourceLoader.ane(154003)
                        .Name = ResourceLoader.ane(154044)
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    parameters.Add(out_features)
                    'Field Map
                    Dim field_map As IGPParameterEdit = New GPParameter
                    Dim fieldDomain As IGPFieldDomain

                    Dim FieldTypeUID As IUID = New UIDClass
                    FieldTypeUID.Value = ResourceLoader.ane(152444)

                    ' Lists the field types the field column accepts. It is the first member of
                    ' the composite domain below.
                    fieldDomain = New GPFieldDomain
                    With fieldDomain
                        .AddType(esriFieldType.esriFieldTypeDouble)
                        .AddType(esriFieldType.esriFieldTypeInteger)
                        .AddType(esriFieldType.esriFieldTypeSingle)
                        .AddType(esriFieldType.esriFieldTypeString)
                        .AddType(esriFieldType.esriFieldTypeSmallInteger)
                        .AddType(esriFieldType.esriFieldTypeString)
                    End With


                    Dim dblRange As IGPNumericDomain
                    dblRange = New GPNumericDomain
                    ' Accepts 0 through 100 with both ends inclusive and rejects an empty value. A
                    ' length of 150 falls outside this range.
                    With dblRange
                        .AllowEmpty = False
                        .LowLimit = 0
                        .LowLimitInclusive = True
                        .SetHighLimit(True, 100)
                    End With

                    ' One domain per column in column order: field types for the source field,
                    ' none for the new name, and the 0–100 range for length and for scale.
                    Dim ipGPDomainCollection As IGPCompositeDomain
                    ipGPDomainCollection = New GPCompositeDomain
                    With ipGPDomainCollection
                        .AddDomain(fieldDomain) ' Types of fields OK
                        .AddDomain(Nothing) 'Everything OK
                        .AddDomain(dblRange)
                        .AddDomain(dblRange)
                    End With

                    Dim lvtFieldMapType As IGPValueTableType
                    lvtFieldMapType = New GPValueTableType

                    Dim shp_Name As IGPDataType = New FieldType

                    ' Column 0 holds the source field, chosen from the input's fields.
                    lvtFieldMapType.AddDataType(shp_Name, ResourceLoader.ane(168918), 10, FieldTypeUID)

                    Dim fld_New_Name As IGPDataType = New GPStringType

                    lvtFieldMapType.AddDataType(fld_New_Name, ResourceLoader.ane(168927), 10, FieldTypeUID)

                    Dim fld_New_Length As IGPDataType = New GPLongType

                    lvtFieldMapType.AddDataType(fld_New_Length, ResourceLoader.ane(168944), 10, FieldTypeUID)

                    Dim fld_New_Scale As IGPDataType = New GPLongType

                    lvtFieldMapType.AddDataType(fld_New_Scale, ResourceLoader.ane(54878), 10, FieldTypeUID)

                    ' The table type describes the columns. The value built next must add the same
                    ' four data types in the same order, because Validate and Execute read columns
                    ' 0 to 3 by index. Column 1 is the new name, and both methods read it into
                    ' variables whose names mention precision.
                    field_map.DataType = lvtFieldMapType


                    Dim lvtFLPP As IGPValueTable
                    lvtFLPP = New GPValueTable
                    lvtFLPP.AddDataType(shp_Name) 'field name
                    lvtFLPP.AddDataType(fld_New_Name) 'field new name
                    lvtFLPP.AddDataType(fld_New_Length) 'length
                    lvtFLPP.AddDataType(fld_New_Scale) 'scale

                    field_map.Value = lvtFLPP

                    field_map.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    field_map.DisplayName = ResourceLoader.ane(168977)
                    field_map.Enabled = True
                    ' Makes the field column depend on the input parameter, matched by the same
                    ' resource name used for in_features.
                    field_map.AddDependency(ResourceLoader.ane(153976))


                    field_map.Name = ResourceLoader.ane(169014)
                    ' Optional: with no rows, Execute keeps every editable field under its own
                    ' name, length and scale.
                    field_map.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                    field_map.ControlCLSID = gpParamClassUID
                    field_map.Domain = ipGPDomainCollection

                    parameters.Add(field_map)

                    Return parameters
                Catch e As Exception

                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Runs on each change in the dialog. It first lets GPUtilities do the standard checks,
        ''' then adds tool-specific work for the output (index 1) and the field map (index 2). Each
        ''' Exit Function inside returns the messages gathered up to that point, because the
        ''' function's own name holds the result.
        ''' </summary>
        Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

            Dim iCount As Integer
            Dim intFieldIndex As Integer
            Dim pFeatureClass As IFeatureClass = Nothing
            Dim listForbiddenField As List(Of String)

            IGPFunction_Validate = New GPMessages

            ' Reserved target names. They are compared with UCase of the new name and
            ' List.Contains is case-sensitive, so an entry matches only if its resource text is
            ' uppercase.
            listForbiddenField = New List(Of String)
            listForbiddenField.Add(ResourceLoader.ane(66517))
            listForbiddenField.Add(ResourceLoader.ane(66510))
            listForbiddenField.Add(ResourceLoader.ane(169051))
            listForbiddenField.Add(ResourceLoader.ane(169062))
            listForbiddenField.Add(ResourceLoader.ane(64580))

            Try
                ' NativeMethods.hu runs before each validation pass.
                Call NativeMethods.hu()

                ' The definitions are built once per instance and reused by every later Validate
                ' call.
                If Me.paramvalues Is Nothing Then
                    Me.paramvalues = IGPFunction_ParameterInfo
                End If

                ' The result holds one message per parameter, in the same order. The loop reads
                ' and replaces them by iCount, so errors set later land on the matching parameter.
                IGPFunction_Validate = m_gpUtilities.InternalValidate(Me.paramvalues, paramvalues, updateValues, True, envMgr)

                Dim pGPparam, gpParameter As IGPParameter
                Dim sNewName As String
                Dim pDeTable As IDETable
                Dim pFieldEdit As IFieldEdit
                Dim plClone As IClone
                Dim pFieldsEdit, pFieldsEditTmp As IFieldsEdit
                Dim bProcessOK As Boolean
                Dim ipDEFC As IDEFeatureClass
                Dim ipMessage As IGPMessage
                Dim inValue, ouValue, pTmpValue As IGPValue
                Dim pGPParam1, pGPParam2 As IGPParameter
                Dim InName, InType, fldAdditional As String

                Dim fieldMap As IGPValueTable
                Dim pGPString As IGPString
                Dim fldNameE As String
                Dim pGPlong_Lenght As IGPLong
                Dim pGPvalue_Name As IGPValue
                Dim pFldPrecision, pFldLength, pFldScale As IGPValue
                Dim pTmpField As IField
                Dim bRes As Boolean
                Dim sInQuery As String
                Dim dictionarFromValueFieldMap As List(Of String)
                Dim dictionarFromValueFieldMapUpdated As Dictionary(Of String, String)
                Dim dictionaryCurrentField As Dictionary(Of String, String)
                Dim sCurFieldType As String
                Dim cnt As Integer

                ' Definition and current value are paired by position. Parameters whose current
                ' value is empty get no further checks here.
                For iCount = 0 To Me.paramvalues.Count() - 1


                    pGPparam = Me.paramvalues.Element(iCount)
                    gpParameter = paramvalues.Element(iCount)

                    v_Value = m_gpUtilities.UnpackGPValue(gpParameter)

                    ipMessage = IGPFunction_Validate.GetMessage(iCount)

                    If v_Value.IsEmpty() = False Then

                        If iCount = 0 Then

                            If m_gpUtilities.Exists(v_Value) = True Then

                                InName = v_Value.GetAsText

                                If InName.Contains(ResourceLoader.ane(53818)) = True Then

                                    InName = PathNormalizer.Normalize(InName)

                                End If

                            End If

                        ElseIf iCount = 1 Then

                            ' The output path decides the target workspace kind. When
                            ' GetWorkspaceType returns an empty string, no schema is derived.
                            InName = v_Value.GetAsText

                            If InName.Contains(ResourceLoader.ane(53818)) = True Then

                                InName = PathNormalizer.Normalize(InName)

                            End If

                            InType = FieldHelper.GetWorkspaceType(InName)

                            If InType <> String.Empty Then

                                Dim pGPParam_In As IGPParameter = Nothing
                                Dim inValue_In As IGPValue = Nothing

                                pGPParam_In = paramvalues.Element(0)

                                inValue_In = m_gpUtilities.UnpackGPValue(pGPParam_In)

                                ' The schema always comes from the input value, not from the
                                ' output's current fields, so each pass starts again from the
                                ' input fields.
                                pDeTable = m_gpUtilities.DecodeDETable(inValue_In)

                                If pDeTable Is Nothing Then

                                    Exit Function

                                End If

                                ipDEFC = pDeTable

                                pFieldsEdit = pDeTable.Fields

                                plClone = pFieldsEdit

                                ' Clones the fields so that conversion and AddField below do not
                                ' change the decoded input's fields object.
                                pFieldsEditTmp = plClone.Clone

                                Dim updateFC As IDEFeatureClass
                                Dim newFields As IFields
                                newFields = Nothing

                                ' Workspace kinds are compared with resource strings. The 62093
                                ' kind gets ToShapefileFields, the 66182 and 62112 kinds get
                                ' ToGeodatabaseFields, and any other kind gets an error.
                                If InType = ResourceLoader.ane(62093) Then
                                    newFields = FieldHelper.ToShapefileFields(CType(pFieldsEditTmp, IFields), Nothing)
                                ElseIf InType = ResourceLoader.ane(66182) Or InType = ResourceLoader.ane(62112) Then
                                    bProcessOK = True
                                    ' bProcessOK is passed in as True and read back. The error is
                                    ' raised only when CheckOutputWorkspace returns True and has cleared it.
                                    If FieldHelper.CheckOutputWorkspace(InName, bProcessOK) Then
                                        If Not bProcessOK Then
                                            IGPFunction_Validate.ReplaceError(iCount, 2, pGPparam.DisplayName + ResourceLoader.ane(155214))
                                            Exit Function
                                        End If
                                    End If
                                    newFields = FieldHelper.ToGeodatabaseFields(CType(pFieldsEditTmp, IFields))
                                Else
                                    ' Severity 2 on the output parameter, and validation stops
                                    ' there.
                                    IGPFunction_Validate.ReplaceError(iCount, 2, pGPparam.DisplayName + ResourceLoader.ane(155366))
                                    Exit Function
                                End If

                                ' When a converter returns Nothing, the cloned, unconverted fields
                                ' are kept.
                                If newFields IsNot Nothing Then
                                    pFieldsEditTmp = newFields
                                End If

                                ' Makes sure the derived schema contains an integer field with the
                                ' 64580 name. That name is also on the reserved list, so no field
                                ' map row can rename another field to it.
                                intFieldIndex = pFieldsEditTmp.FindField(ResourceLoader.ane(64580))

                                If intFieldIndex = -1 Then

                                    pFieldEdit = New Field

                                    pFieldEdit.Name = ResourceLoader.ane(64580)
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeInteger

                                    pFieldsEditTmp.AddField(pFieldEdit)

                                End If

                                ' The output value is cloned rather than edited in place. It takes
                                ' the input's shape type and the derived fields, then is packed
                                ' back so the dialog shows the new schema.
                                plClone = v_Value
                                ouValue = plClone.Clone
                                updateFC = ouValue

                                updateFC.ShapeType = ipDEFC.ShapeType

                                pDeTable = updateFC

                                pDeTable.Fields = pFieldsEditTmp

                                ouValue = pDeTable

                                m_gpUtilities.PackGPValue(ouValue, gpParameter)

                            End If

                        ElseIf iCount = 2 Then

                            ' Reads parameters 0 and 1 straight from the framework's array,
                            ' because the map is checked against the current input and output.
                            pGPParam1 = paramvalues.Element(0)
                            pGPParam2 = paramvalues.Element(1)

                            inValue = m_gpUtilities.UnpackGPValue(pGPParam1)
                            pTmpValue = m_gpUtilities.UnpackGPValue(pGPParam2)

                            InName = pTmpValue.GetAsText

                            If InName.Contains(ResourceLoader.ane(53818)) = True Then

                                InName = PathNormalizer.Normalize(InName)

                            End If

                            ' InType later enables the 10-character name limit for the 62093
                            ' workspace kind.
                            InType = FieldHelper.GetWorkspaceType(InName)

                            pDeTable = m_gpUtilities.DecodeDETable(inValue)

                            If pDeTable Is Nothing Then

                                Exit Function

                            End If

                            ipDEFC = pDeTable

                            ' The shape type picks the value passed to FieldMapHasBadName as fldAdditional; any
                            ' shape not listed gets the last resource.
                            If ipDEFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                fldAdditional = ResourceLoader.ane(9171)

                            ElseIf ipDEFC.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                fldAdditional = ResourceLoader.ane(9338)

                            ElseIf ipDEFC.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                fldAdditional = ResourceLoader.ane(54208)

                            ElseIf ipDEFC.ShapeType = esriGeometryType.esriGeometryPoint Then
                                fldAdditional = ResourceLoader.ane(16459)

                            Else
                                fldAdditional = ResourceLoader.ane(169069)

                            End If

                            ' A clone of the input fields, used only for name lookups and field
                            ' properties.
                            pFieldsEdit = pDeTable.Fields

                            plClone = pFieldsEdit
                            pFieldsEditTmp = plClone.Clone

                            fieldMap = v_Value

                            sNewName = String.Empty

                            ' Three collections are built here. The list records source names
                            ' already seen. dictionaryCurrentField maps source name to new-name
                            ' text. The dictionary passed to FieldMapHasBadName maps each new name
                            ' to "type, length, scale" text.
                            dictionarFromValueFieldMap = New List(Of String)
                            dictionaryCurrentField = New Dictionary(Of String, String)
                            dictionarFromValueFieldMapUpdated = New Dictionary(Of String, String)

                            For cnt = 0 To fieldMap.RecordCount - 1

                                pGPvalue_Name = fieldMap.GetValue(cnt, 0)

                                If pGPvalue_Name.IsEmpty() = False Then


                                    fldNameE = pGPvalue_Name.GetAsText


                                    ' A row whose source name repeats an earlier row skips every
                                    ' check and stays in the table.
                                    If dictionarFromValueFieldMap.Contains(fldNameE) = False Then
                                        'Check if field name has been processed
                                        dictionarFromValueFieldMap.Add(fldNameE)

                                        ' Rows whose source field is not in the input are removed
                                        ' further down.
                                        intFieldIndex = pFieldsEditTmp.FindField(fldNameE)

                                        If intFieldIndex <> -1 Then

                                            pTmpField = pFieldsEditTmp.Field(intFieldIndex)
                                            sCurFieldType = FieldHelper.FieldTypeWord(pTmpField)

                                            If pTmpField.Type = esriFieldType.esriFieldTypeGeometry Or _
                                                pTmpField.Type = esriFieldType.esriFieldTypeBlob Or _
                                                pTmpField.Type = esriFieldType.esriFieldTypeRaster Or _
                                                pTmpField.Type = esriFieldType.esriFieldTypeOID Or _
                                                pTmpField.Type = esriFieldType.esriFieldTypeGlobalID Or _
                                                pTmpField.Type = esriFieldType.esriFieldTypeGUID Then

                                                fieldMap.RemoveRecord(cnt)
                                                ' RemoveRecord shortens the table while cnt keeps
                                                ' counting, so the loop ends at once. Rows after
                                                ' this one are not checked in this pass, but FieldMapHasBadName
                                                ' below still runs on the names collected so far.
                                                Exit For

                                            End If

                                            ' Non-editable fields cannot be renamed, so their row
                                            ' is dropped and the pass ends, as with the excluded
                                            ' types above.
                                            If pTmpField.Editable = False Then
                                                fieldMap.RemoveRecord(cnt)
                                                Exit For
                                            End If

                                            'Get other parameters of the current field
                                            pFldPrecision = fieldMap.GetValue(cnt, 1)
                                            ' Column 2 is length and column 3 is scale, as set up
                                            ' in ParameterInfo.
                                            pFldLength = fieldMap.GetValue(cnt, 2)
                                            pFldScale = fieldMap.GetValue(cnt, 3)


                                            ' An empty length is filled from the source field:
                                            ' Length for string fields, Precision for others. For
                                            ' example, a string field of length 50 puts 50 into
                                            ' column 2. The message on the field map is cleared
                                            ' first.
                                            If pFldLength.IsEmpty() Then
                                                pGPlong_Lenght = New GPLong

                                                If pTmpField.Type = esriFieldType.esriFieldTypeString Then

                                                    pGPlong_Lenght.Value = pTmpField.Length


                                                Else

                                                    pGPlong_Lenght.Value = pTmpField.Precision

                                                End If

                                                IGPFunction_Validate.ReplaceMessage(iCount, "")
                                                fieldMap.SetValue(cnt, 2, pGPlong_Lenght)

                                            End If


                                            ' An empty scale becomes 0 for string fields and the
                                            ' field's Scale for others.
                                            If pFldScale.IsEmpty() Then

                                                pGPlong_Lenght = New GPLong

                                                If pTmpField.Type = esriFieldType.esriFieldTypeString Then

                                                    pGPlong_Lenght.Value = 0

                                                Else

                                                    pGPlong_Lenght.Value = pTmpField.Scale

                                                End If

                                                IGPFunction_Validate.ReplaceMessage(iCount, "")
                                                fieldMap.SetValue(cnt, 3, pGPlong_Lenght)

                                            End If

                                            pGPString = New GPString

                                            ' A row with no new name is an error on the field map,
                                            ' and checking stops.
                                            If pFldPrecision.IsEmpty Then
                                                IGPFunction_Validate.ReplaceError(iCount, 2, ResourceLoader.ane(169092))
                                                Exit For
                                            End If

                                            sNewName = pFldPrecision.GetAsText

                                            ' Compares the uppercased new name against the
                                            ' reserved list.
                                            If listForbiddenField.Contains(UCase(sNewName)) Then
                                                IGPFunction_Validate.ReplaceError(iCount, 2, ResourceLoader.ane(169125) + sNewName)
                                                Exit For
                                            End If

                                            If InType = ResourceLoader.ane(62093) Then

                                                ' Applies only to the 62093 workspace kind. The
                                                ' limit counts characters after trimming, so
                                                ' "POPULATION_2" (12 characters) is rejected.
                                                If Len(Trim(sNewName)) > 10 Then
                                                    IGPFunction_Validate.ReplaceError(iCount, 2, ResourceLoader.ane(169174) + sNewName)
                                                    Exit For
                                                End If
                                            End If


                                            ' Fields other than Double and Single get scale 0
                                            ' whatever the user entered. An integer field with
                                            ' scale 3 is stored as 0.
                                            If Not (pTmpField.Type = esriFieldType.esriFieldTypeDouble Or pTmpField.Type = esriFieldType.esriFieldTypeSingle) Then

                                                pGPlong_Lenght = New GPLong

                                                pGPlong_Lenght.Value = 0

                                                fieldMap.SetValue(cnt, 3, pGPlong_Lenght)

                                            End If


                                            ' This Add cannot hit a duplicate key, because the
                                            ' check above lets each source name through once. The
                                            ' length and scale text here come from values read
                                            ' before the filling above, whereas the next Add
                                            ' rereads the table.
                                            dictionaryCurrentField.Add(fldNameE, sNewName + ResourceLoader.ane(63065) + pFldLength.GetAsText + ResourceLoader.ane(63065) + pFldScale.GetAsText)

                                            'Check that the field name is not used for other field
                                            If dictionarFromValueFieldMapUpdated.ContainsKey(sNewName) = True Then
                                                IGPFunction_Validate.ReplaceError(iCount, 2, ResourceLoader.ane(169291) + sNewName)
                                                Exit For
                                            End If

                                            ' Stores the type word, length and scale joined by the
                                            ' 66455 separator, reading the table again so filled
                                            ' cells are included.
                                            dictionarFromValueFieldMapUpdated.Add(sNewName, sCurFieldType + ResourceLoader.ane(66455) + fieldMap.GetValue(cnt, 2).GetAsText _
                                                                                  + ResourceLoader.ane(66455) + fieldMap.GetValue(cnt, 3).GetAsText)


                                        Else
                                            fieldMap.RemoveRecord(cnt)
                                            Exit For
                                        End If

                                    Else

                                        fieldMap.RemoveRecord(cnt)
                                        Exit For

                                    End If

                                End If

                            Next cnt

                            sInQuery = String.Empty

                            ' When FieldMapHasBadName returns True, sInQuery holds the text shown as the field
                            ' map error.
                            bRes = FieldHelper.FieldMapHasBadName(InName, ResourceLoader.ane(54745), fldAdditional, dictionarFromValueFieldMapUpdated, sInQuery)

                            If bRes = True Then
                                IGPFunction_Validate.ReplaceError(iCount, 2, sInQuery)
                            End If

                        End If
                    End If
                Next iCount

            Catch e As Exception
                ' Any exception is added as a general error that carries Err.Description, not tied
                ' to one parameter.
                IGPFunction_Validate.AddError(2, ResourceLoader.ane(153516) + Err.Description + ResourceLoader.ane(153523))
            End Try

        End Function

        ''' <summary>
        ''' Reads the input feature class and output path, builds a default identity mapping for
        ''' every editable field, and applies the field map rows to it. After the run checks it
        ''' deletes any existing output and copies with the final mapping, showing status messages
        ''' through DialogHelper.
        ''' </summary>
        Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute


            Dim pFeatureClass As IFeatureClass = Nothing
            Dim listForbiddenField As List(Of String)

            listForbiddenField = New List(Of String)
            listForbiddenField.Add(ResourceLoader.ane(66517))
            listForbiddenField.Add(ResourceLoader.ane(66510))
            listForbiddenField.Add(ResourceLoader.ane(169051))
            listForbiddenField.Add(ResourceLoader.ane(169062))
            listForbiddenField.Add(ResourceLoader.ane(64580))
            Dim bStatusShown As Boolean = False

            Try

                ' The run's values are read from the argument, so Me.paramvalues keeps the
                ' definition for a later Validate on this instance.
                Dim pGPparam As IGPParameter
                Dim inFC As String

                ' A parameter value may arrive as a variable, so each one is unpacked before use.
                pGPparam = paramvalues.Element(0)
                v_Value = pGPparam.Value

                Dim query As IQueryFilter = Nothing

                If TypeOf v_Value Is IGPVariable Then
                    v_Value = m_gpUtilities.UnpackGPValue(v_Value)

                End If

                m_gpUtilities.DecodeFeatureLayer(v_Value, pFeatureClass, query)

                pGPparam = paramvalues.Element(1)
                v_Value = pGPparam.Value

                If TypeOf v_Value Is IGPVariable Then
                    v_Value = m_gpUtilities.UnpackGPValue(v_Value)

                End If

                ' The output path text is used both in messages and as the copy target.
                inFC = v_Value.GetAsText
                Dim cntFIlter As Integer

                Dim ipGeoProcSet As IGeoProcessorSettings
                Dim pFields As IFields
                Dim pTmpField As IField
                Dim sLength, sScale As String
                Dim fldNameE, fldNewNameU As String
                Dim pFieldType As String
                Dim cntIterator As Integer
                Dim ipValueFieldMap As IGPValue
                Dim bRes As Boolean
                Dim sFIeldsPref As String
                Dim intFieldIndex As Integer

                ipGeoProcSet = envMgr

                ' Existing output is deleted only when the environment allows overwriting, once
                ' the checks below have passed.
                Dim pOutVal As IGPValue = Nothing
                ' Existing output with overwrite off ends the run with an error. With overwrite
                ' on, the value is only remembered here and deleted further down.
                If m_gpUtilities.Exists(v_Value) Then
                    If ipGeoProcSet.OverwriteOutput Then
                        pOutVal = v_Value
                    Else
                        message.AddError(2, inFC + ResourceLoader.ane(153605))
                        Exit Sub
                    End If
                End If

                sFIeldsPref = NativeMethods.GetFCSchema(pFeatureClass)

                pFields = pFeatureClass.Fields

                Dim FieldMapFromName As Dictionary(Of String, String)
                Dim FieldsMapFromNameU As Dictionary(Of String, String)

                FieldMapFromName = New Dictionary(Of String, String)
                FieldsMapFromNameU = New Dictionary(Of String, String)


                cntIterator = 0

                ' Skips geometry, OID and non-editable fields. For the rest, FieldMapFromName maps
                ' the exact name to "name, length, scale", so unmapped fields keep their name.
                ' FieldsMapFromNameU tracks the uppercase names in use. A string field NAME of
                ' length 50 and scale 0 starts as NAME mapped to "NAME", "50", "0" joined by the
                ' 63065 separator.
                For cntFIlter = 0 To pFields.FieldCount - 1

                    pTmpField = pFields.Field(cntFIlter)

                    If Not (pTmpField.Type = esriFieldType.esriFieldTypeGeometry) And Not (pTmpField.Type = esriFieldType.esriFieldTypeOID) Then

                        fldNameE = pTmpField.Name

                        If pTmpField.Editable Then

                            If pTmpField.Type = esriFieldType.esriFieldTypeString Then

                                sLength = pTmpField.Length.ToString

                            Else

                                sLength = pTmpField.Precision.ToString

                            End If

                            pFieldType = FieldHelper.FieldTypeWord(pTmpField)

                            sScale = pTmpField.Scale.ToString

                            'Put field mapping in dictionary
                            FieldMapFromName.Add(fldNameE, fldNameE + ResourceLoader.ane(63065) + sLength + ResourceLoader.ane(63065) + sScale)

                            ' Dictionary.Add throws if the uppercase key is already present, and
                            ' the Catch below then reports it.
                            FieldsMapFromNameU.Add(UCase(fldNameE), pFieldType + ResourceLoader.ane(66455) + sLength + ResourceLoader.ane(66455) + sScale)


                        End If
                    End If
                Next cntFIlter

                pGPparam = paramvalues.Element(2)
                v_Value = pGPparam.Value

                If TypeOf v_Value Is IGPVariable Then
                    v_Value = m_gpUtilities.UnpackGPValue(v_Value)

                End If


                Dim pvTableRef As IGPValueTable
                pvTableRef = v_Value

                ' Rows are applied in table order. Rows that are empty, name a missing field, or
                ' name an excluded field type are skipped without error.
                For cntIterator = 0 To pvTableRef.RecordCount - 1
                    ipValueFieldMap = pvTableRef.GetValue(cntIterator, 0)

                    If ipValueFieldMap.IsEmpty() = False Then

                        fldNewNameU = ipValueFieldMap.GetAsText


                        ' FindField runs on the feature class whose Fields collection is indexed
                        ' just below.
                        intFieldIndex = pFeatureClass.FindField(fldNewNameU)

                        If intFieldIndex = -1 Then
                            Continue For
                        End If

                        pTmpField = pFields.Field(intFieldIndex)

                        pFieldType = FieldHelper.FieldTypeWord(pTmpField)

                        If pTmpField.Type = esriFieldType.esriFieldTypeGeometry Or _
                             pTmpField.Type = esriFieldType.esriFieldTypeBlob Or _
                             pTmpField.Type = esriFieldType.esriFieldTypeRaster Or _
                             pTmpField.Type = esriFieldType.esriFieldTypeOID Or _
                             pTmpField.Type = esriFieldType.esriFieldTypeGlobalID Or _
                             pTmpField.Type = esriFieldType.esriFieldTypeGUID Then

                            Continue For
                        End If

                        Dim fromFieldPrecision As IGPValue
                        Dim fromFieldLength As IGPValue
                        Dim fromFieldScale As IGPValue
                        Dim toFieldName As String
                        Dim toField As String

                        fromFieldPrecision = pvTableRef.GetValue(cntIterator, 1)
                        fromFieldLength = pvTableRef.GetValue(cntIterator, 2)
                        fromFieldScale = pvTableRef.GetValue(cntIterator, 3)


                        toFieldName = fromFieldPrecision.GetAsText

                        ' A new name that matches, ignoring case, any other name still in use stops the
                        ' tool before anything is written.
                        If FieldsMapFromNameU.ContainsKey(UCase(toFieldName)) = True AndAlso UCase(toFieldName) <> UCase(fldNewNameU) Then
                            message.AddError(2, toFieldName + ResourceLoader.ane(169342))
                            Exit Sub
                        End If

                        ' Only fields collected in the first loop get their mapping replaced.
                        ' Length and scale are taken as text from the row.
                        If FieldMapFromName.ContainsKey(fldNewNameU) = True Then

                            toFieldName = fromFieldPrecision.GetAsText
                            sLength = fromFieldLength.GetAsText
                            sScale = fromFieldScale.GetAsText

                            toField = toFieldName + ResourceLoader.ane(63065) + sLength + ResourceLoader.ane(63065) + sScale

                            FieldMapFromName(fldNewNameU) = toField

                        End If

                        'Remove the old field name from the list of names in use
                        FieldsMapFromNameU.Remove(UCase(fldNewNameU))

                        FieldsMapFromNameU.Add(UCase(toFieldName), pFieldType + ResourceLoader.ane(66455) + fromFieldLength.GetAsText + ResourceLoader.ane(66455) + _
                                        fromFieldScale.GetAsText)

                    End If


                Next cntIterator

                ' Both branches end the run through NativeMethods.ht when their check fails. That
                ' happens before any existing output is deleted and before anything is written.
                If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                    bRes = NativeMethods.ht(ResourceLoader.ane(148))
                    Exit Sub

                Else

                    If KeyTable.gb(KeyTable.fd()) = False Then
                        NativeMethods.ht(ResourceLoader.ane(148))
                        Exit Sub
                    End If

                End If


                ' Deletion comes only after every check has passed, with a warning naming the
                ' output.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(inFC + ResourceLoader.ane(153542))
                    m_gpUtilities.Delete(pOutVal)
                End If

                'Put information on processing
                Dim msgStarting, displayName, msg1 As String
                Dim pOutFeatureClass As IFeatureClass


                msgStarting = ResourceLoader.ane(155425)

                displayName = IGPFunction_DisplayName

                msg1 = ResourceLoader.ane(155480)
                ' bStatusShown lets the Catch send the closing message once a status message has
                ' been shown.
                DialogHelper.ShowMessage(msg1, displayName, True)
                bStatusShown = True

                ' FieldMapFromName now maps every kept source field to its target name, length and
                ' scale. A Nothing result means the copy failed.
                pOutFeatureClass = FieldHelper.CopyWithFieldMap(pFeatureClass, inFC, FieldMapFromName)

                If pOutFeatureClass Is Nothing Then
                    ' The error is logged and the closing status messages are sent before leaving.
                    message.AddError(2, ResourceLoader.ane(153836) + displayName + msgStarting)

                    msg1 = ResourceLoader.ane(54021)
                    DialogHelper.ShowMessage(msg1, displayName, True)

                    msg1 = ResourceLoader.ane(54036)
                    DialogHelper.ShowMessage(msg1, "", False)

                    Exit Sub
                End If

                msg1 = ResourceLoader.ane(54127)
                DialogHelper.ShowMessage(msg1, displayName, True)

                msg1 = ResourceLoader.ane(54036)
                DialogHelper.ShowMessage(msg1, "", False)

            Catch ex As Exception
                ' Exceptions from any step, including duplicate keys in the dictionaries above,
                ' end here as a severity-2 error.
                message.AddError(2, ResourceLoader.ane(169389) + Err.Description)
                If bStatusShown Then DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)

            End Try
        End Sub

    End Class

End Namespace
