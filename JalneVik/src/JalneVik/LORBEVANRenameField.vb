' Provides a geoprocessing tool that renames one attribute field of a feature layer. ParameterInfo
' defines four parameters in a fixed order: input layer, field to rename, new name, and derived
' output layer. Validate walks those parameters by index and carries the decoded input table and
' chosen field name forward, so later parameters can be checked and the output schema previewed
' with the field renamed. Execute rereads the first three values, decodes the feature class and
' passes the rename to FieldHelper.RenameField, with info dialogs shown around the call. The
' m_gpInVariable field is scratch state that both methods overwrite for each parameter they read.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Windows.Forms

Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.VisualBasic
Imports App
Namespace JalneVik
Public Class LORBEVANRenameField
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Holds the unpacked value of whichever parameter is currently being examined; each pass of
    ''' the Validate loop and each read in Execute replaces it, so it carries no meaning between
    ''' calls.
    ''' </summary>
    Private m_gpInVariable As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled lazily on the first Validate call and reused afterwards; their
    ''' order must match the order of the values passed in.
    ''' </summary>
    Private m_gpParameters As IArray
    ''' <summary>
    ''' Shared helper used to validate, unpack, decode and pack geoprocessing values for both
    ''' Validate and Execute.
    ''' </summary>
    Private m_GPTools As GPUtilities = New GPUtilitiesClass()
#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return Resources.GetString("GPTOOL_NAME_RENAME_FIELD")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Dim pName As IName
            Dim x As Integer = 30I
            pName = NameFactory.GetFunctionNameN(x)
            Return pName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1144
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & "\RenameField.bmp"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "RenameField_metadata.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "LORBEVANRenameField"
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
        Return True
    End Function

    ''' <summary>
    ''' Builds a new array on every read, and the element order is the index contract that Validate
    ''' and Execute rely on: 0 is the layer, 1 the field, 2 the new name and 3 the output.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            Dim cocFrmClassID As UID = New UID()
            Dim cocBtnClassID As UID = New UID()

            Try
                ' The field parameter below uses this class ID as its custom control.
                cocFrmClassID.Value = c_sEtMeasureControl

                Dim parameterArray As IArray
                parameterArray = New ArrayClass()

                Dim inputFCParam0 As IGPParameterEdit
                inputFCParam0 = New GPParameter
                With inputFCParam0
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = Resources.GetString("GPTOOLDESS_INPUT_LAYER_TEXT")
                    .Name = "in_layer"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArray.Add(inputFCParam0)

                Dim inputfieldParam As IGPParameterEdit
                inputfieldParam = New GPParameter()
                ' The field parameter depends on "in_layer", so its choices come from the selected
                ' layer, restricted by the domain to the eight listed field types.
                With inputfieldParam
                    .DataType = New FieldType()

                    Dim fieldDomain As IGPFieldDomain
                    fieldDomain = New GPFieldDomain()
                    fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeDate)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeBlob)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeXML)
                    .Domain = fieldDomain

                    .Value = New Field()
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = Resources.GetString("GPTOOLDESS_FEATURE_FIELD_TEXT")
                    .Enabled = True
                    .AddDependency("in_layer")
                    .Name = "field_name"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = cocFrmClassID
                End With
                parameterArray.Add(inputfieldParam)

                Dim NewField As IGPParameterEdit = New GPParameter
                With NewField
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = Resources.GetString("GPTOOLDESS_NEW_FIELD_TEXT")
                    .Enabled = True
                    .Name = "new_field_name"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArray.Add(NewField)

                ' Derived output that also depends on "in_layer"; Validate fills it with a copy of
                ' the input whose schema shows the renamed field.
                Dim OutputTableParam As IGPParameterEdit
                OutputTableParam = New GPParameter
                With OutputTableParam
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = Resources.GetString("GPTOOLDESS_OUTPUT_TEXT")
                    .Enabled = True
                    .Name = "out_feature_class"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                    .AddDependency("in_layer")
                End With
                parameterArray.Add(OutputTableParam)

                Return parameterArray
            Catch ex As Exception
                ' Any failure while building the definitions yields Nothing rather than a partial
                ' array.
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks through InternalValidate first, which gives one message per
    ''' parameter; custom errors then replace those messages by parameter index. The loop depends on
    ''' order, because index 0 sets pTable and pGPInVariable, index 1 sets geometryField, and index
    ''' 2 uses all three.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pTable As IDETable = Nothing
        Dim msgNdx As Integer
        Dim pGPMessage As IGPMessage
        Dim pGPMessages As IGPMessages = New GPMessages()
        Dim gpParam As IGPParameter
        Dim paramvar As IGPParameter
        Dim geometryField As String = String.Empty
        Dim c As IClone = Nothing
        Dim pGPInVariable As IGPValue = Nothing
        Dim pTable_Out As IDETable = Nothing

        Try
            NativeMethods.CheckOptional()

            ' Caches the definitions so later validations do not rebuild them.
            If m_gpParameters Is Nothing Then
                m_gpParameters = Me.IGPFunction_ParameterInfo
            End If

            pGPMessages = m_GPTools.InternalValidate(m_gpParameters, paramvalues, updateValues, True, envMgr)
            For msgNdx = 0 To m_gpParameters.Count - 1
                gpParam = CType(m_gpParameters.Element(msgNdx), IGPParameter)
                paramvar = CType(paramvalues.Element(msgNdx), IGPParameter)
                m_gpInVariable = m_GPTools.UnpackGPValue(paramvar)
                pGPMessage = pGPMessages.GetMessage(msgNdx)

                ' Make sure parameter error checks are not performed on variables.
                If Not (m_gpInVariable.IsEmpty()) Then
                    If msgNdx = 0 Then

                        ' The input table is decoded only when the layer exists; otherwise pTable
                        ' stays Nothing and the field checks at index 1 are skipped.
                        If m_GPTools.Exists(m_gpInVariable) Then
                            Dim arcpyinfo = m_gpInVariable.GetAsText()
                            If arcpyinfo.Contains(ResourceLoader.GetString(53818)) = True Then
                                arcpyinfo = PathNormalizer.ConvertArcPyDependentConditionToNormal(arcpyinfo)
                            End If

                            Dim pQueryFilter As IQueryFilter = Nothing
                            m_GPTools.DecodeFeatureLayer(m_gpInVariable, pFeatureClass, pQueryFilter)
                            pTable = m_GPTools.DecodeDETable(m_gpInVariable)

                        End If

                        ' Clones the input value so the schema edits made at index 2 act on the
                        ' copy's table description and not on the input's.
                        c = m_gpInVariable
                        pGPInVariable = c.Clone() : pTable_Out = m_GPTools.DecodeDETable(pGPInVariable)

                    ElseIf msgNdx = 1 Then
                        If Not pTable Is Nothing Then


                            Dim inputField = m_gpInVariable.GetAsText()

                            Dim pFields = pTable.Fields
                            Dim fieldIndex = pFields.FindField(inputField)
                            ' A name not found in the input table stops the loop, so the new-name
                            ' checks and the output schema are skipped on this pass.
                            If fieldIndex = -1 Then
                                pGPMessages.ReplaceError(msgNdx, 2, Resources.GetString("GPTOOL_ERROR_FIELD_INPUT"))
                                Exit For
                            End If

                            Dim inField = pFields.Field(fieldIndex)

                            ' Geometry fields, object ID fields and fields that cannot be edited
                            ' are flagged; the loop continues and geometryField is still recorded.
                            If inField.Type = esriFieldType.esriFieldTypeGeometry Then
                                pGPMessages.ReplaceError(msgNdx, 2, Resources.GetString("GPTOOL_ERROR_FIELD_TYPE_BLOB"))
                            End If

                            If inField.Type = esriFieldType.esriFieldTypeOID Then
                                pGPMessages.ReplaceError(msgNdx, 2, Resources.GetString("GPTOOL_ERROR_FIELD_TYPE_GEOMETRY"))
                            End If

                            If inField.Editable = False Then
                                pGPMessages.ReplaceError(msgNdx, 2, String.Concat(Resources.GetString("GPTOOL_ERROR_FIELD_TYPE_UNEDITABLE"), inField.Name))
                            End If

                            ' Remembers the chosen field name; index 2 builds the output schema
                            ' only when this is non-empty.
                            geometryField = inputField
                        End If


                    ElseIf msgNdx = 2 Then

                        If Not pGPInVariable Is Nothing Then

                            ' define the output table here
                            pTable_Out = m_GPTools.DecodeDETable(pGPInVariable)
                            ' Oldfield holds the text of the new-name parameter.
                            Dim Oldfield = m_gpInVariable.GetAsText()

                            Dim tableFields As IFields = pTable_Out.Fields
                            ' A name already in the table is reported as an error, but the preview
                            ' schema below is still built.
                            If tableFields.FindField(Oldfield) <> -1 Then
                                pGPMessages.ReplaceError(msgNdx, 2, "The Field " + Oldfield + " already exists in the Dataset.")
                            End If

                            Dim fieldEditsout As IFieldsEdit
                            fieldEditsout = New Fields
                            ' Copies every field in its original position and renames only the
                            ' chosen one. Example: with fields OBJECTID, Shape, NAME, choosing
                            ' NAME with new name LABEL gives OBJECTID, Shape, LABEL.
                            If geometryField <> "" Then
                                Dim c3 As IClone
                                For i = 0 To tableFields.FieldCount - 1 Step 1
                                    Dim curField = tableFields.Field(i)
                                    If curField.Name <> geometryField Then
                                        c3 = curField ' for Adding a clone field
                                        fieldEditsout.AddField(CType(c3.Clone, IField))
                                    Else
                                        c3 = curField
                                        Dim fieldEditout As IFieldEdit = CType(c3.Clone, IFieldEdit)
                                        fieldEditout.Name = Oldfield

                                        fieldEditsout.AddField(fieldEditout)

                                    End If
                                Next
                                ' Replaces the clone's field list and packs the clone into
                                ' parameter 3, so the derived output shows the renamed field.
                                pTable_Out.Fields = CType(fieldEditsout, IFields)
                                Dim attribute3 = paramvalues.Element(3)
                                m_GPTools.PackGPValue(pGPInVariable, attribute3)

                            End If
                        End If


                    ElseIf msgNdx = 3 Then

                    End If
                End If
            Next
            Return pGPMessages

        Catch ex As Exception
            ' Any exception is turned into a single error message, and the messages gathered so
            ' far are still returned.
            pGPMessages.AddError(2, "Unable to validate. " + Err.Description + ". ")
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads parameters 0 to 2 from the passed values, unpacking any that are variables, then
    ''' renames the field on the decoded feature class.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim bInfoShown As Boolean = False
        Try
            ' This local name hides the class field, so the cached definitions used by Validate
            ' are not replaced with run-time values.
            Dim m_gpParameters As IArray = paramvalues
            Dim param As IGPParameter = CType(m_gpParameters.Element(0), IGPParameter)

            m_gpInVariable = param.Value
            If (TypeOf m_gpInVariable Is IGPVariable) Then
                m_gpInVariable = m_GPTools.UnpackGPValue(m_gpInVariable)
            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' The layer is decoded straight to its feature class, and the rename acts on that
            ' class.
            m_GPTools.DecodeFeatureLayer(m_gpInVariable, pFeatureClass, pQueryFilter)

            param = CType(m_gpParameters.Element(1), IGPParameter)
            m_gpInVariable = param.Value
            If (TypeOf m_gpInVariable Is IGPVariable) Then
                m_gpInVariable = m_GPTools.UnpackGPValue(m_gpInVariable)
            End If
            Dim inputfieldName = m_gpInVariable.GetAsText()

            param = CType(m_gpParameters.Element(2), IGPParameter)
            m_gpInVariable = param.Value
            If (TypeOf m_gpInVariable Is IGPVariable) Then
                m_gpInVariable = m_GPTools.UnpackGPValue(m_gpInVariable)
            End If
            Dim outputFieldName = m_gpInVariable.GetAsText()




            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            Dim y As String = Me.IGPFunction_DisplayName
            Dim sMsg2 As String = Resources.GetString("GPTOOL_ERROR_UNABLE_TO_RENAME_FIELD")

            ' Marks the dialog as shown so the exception handler closes it only if it was opened.
            DialogHelper.ShowInfo(ResourceLoader.GetString(155480), y, True)
            bInfoShown = True
            ' A False result adds a tool error, shows a failure notice, closes the dialog and ends
            ' the run without throwing.
            Dim bSuccess As Boolean = FieldHelper.RenameField(pFeatureClass, inputfieldName, outputFieldName)
            If bSuccess = False Then
                message.AddError(2, Resources.GetString("GPTools_Copy_Error") & y & sMsg2)
                DialogHelper.ShowInfo(ResourceLoader.GetString(54021), y, True)
                DialogHelper.ShowInfo(ResourceLoader.GetString(54036), "", False)
                Return
            End If
            ' On success a completion notice is shown and the dialog is closed the same way as on
            ' failure.
            DialogHelper.ShowInfo(ResourceLoader.GetString(54127), y, True)
            DialogHelper.ShowInfo(ResourceLoader.GetString(54036), "", False)

        Catch ex As Exception
            ' An exception ends the run with this error, and a dialog already shown is closed.
            message.AddError(2, "Unable to execute. " + Err.Description)
            If bInfoShown Then DialogHelper.ShowInfo(ResourceLoader.GetString(54036), "", False)
            Return
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The getter defers to NativeMethods, and values assigned through the setter are ignored.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Sub New()
    End Sub

End Class
End Namespace
