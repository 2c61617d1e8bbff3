' Copies an input feature layer or table to a new feature class that leaves out a chosen set of
' fields, as a geoprocessing tool. ParameterInfo defines three parameters at fixed positions:
' input at 0, optional output at 1, and a value table of field names at 2. Validate and Execute
' read values by those same indexes. Validate caches that definition, derives the output schema
' from a clone of the input fields, and prunes invalid field entries. Execute gathers the names,
' runs its checks, removes an existing output only when overwriting is allowed, and delegates
' creation to FieldHelper.getCreatedSingleNewFeatureClass.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports System.IO
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Imports ETGeoWizards.BaseClasses
Imports ETGeoWizards.ETCommons

Namespace JalneVik
''' <summary>
''' The geoprocessing framework drives this class through IGPFunction: it asks for ParameterInfo,
''' calls Validate while the user edits the dialog, and calls Execute once to run the tool.
''' </summary>
Public Class LORBEVANDeleteMultipleFields
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute, each of which overwrites it with the unpacked
    ''' value of the parameter being handled. The Validate branches for indexes 1 and 2 read it as
    ''' the current parameter's value.
    ''' </summary>
    Dim m_ParamValue As IGPValue
    ''' <summary>
    ''' Built once from ParameterInfo on the first Validate. Execute reads the array of values
    ''' passed to the run from a local array.
    ''' </summary>
    Dim paramvars As IArray
    ''' <summary>
    ''' One helper instance per tool object, used for unpacking and packing values, existence
    ''' checks, decoding tables and layers, and deleting outputs.
    ''' </summary>
    Dim gpUtility As GPUtilities = New GPUtilities
#Region " IGPTool Members"

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The getter reflects a NativeMethods flag, and the setter discards its value, so
            ' callers cannot change this setting.
            Return NativeMethods.isStartedWithLogging
        End Get
        Set(ByVal Value As Boolean)
            'Not needed
        End Set
    End Property


    'Name of the tool displayed in the dialog
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Delete Multiple Fields"
        End Get
    End Property

    'IName object referring to the fully qualified name of the class that implements this function.
    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.LORBEVANGetToolName(124), IName)
        End Get
    End Property

    'Use to change the context of the help subject if you leverage another tool's help or another application's help. 
    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1041
        End Get
    End Property

    'The file path of the CHM or HTML file to be shown for this tool
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in a Documents folder under the application's install
            ' directory.
            Return My.Application.Info.DirectoryPath + "\Documents\" + NameConste.Geoprocessing_Help_File
        End Get
    End Property

    'The url or file path to the XML file that defines the metadata for this tool
    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "Delete_Multiple_Fields.xml"
        End Get
    End Property


    'Name of the tool displayed in the Toolbox tree
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "DeleteMultipleFields"
        End Get
    End Property

    'UiD object identifying a Component Object Model (COM) DLL to use as the tool dialog box when this tool is executed from ArcCatalog.
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        'No renderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.isRunnableFunction; a False result tells the
        ' framework the tool cannot run.
        Return KeyTable.isRunnableFunction
    End Function


    ''' <summary>
    ''' A new array is built on every call. The order of the three Add calls fixes indexes 0, 1 and
    ''' 2, which Validate and Execute rely on. If any step throws, Nothing is returned; Validate
    ''' then fails on paramvars.Count and reports through its own Catch, and it retries on the next
    ''' call because paramvars stays Nothing.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim [paramArray] As IArray
            Dim parameter As IGPParameterEdit
            Dim FieldDomain As IGPFieldDomain
            ' This UID binds the custom field-list combo to the third parameter further down.
            Dim dFieldListUID As UID = New UID
            Try
                'Define the UID for the custom control
                dFieldListUID.Value = "JalneVik.ET_FieldNameListComboControl"

                'Initalize Array
                [paramArray] = New ArrayClass

                'INPUT TABLE
                parameter = New GPParameter
                ' The input parameter accepts feature layers and starts with an empty
                ' GPFeatureLayer value.
                parameter.DataType = New GPFeatureLayerType
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Input Feature Layer or Table"
                parameter.Name = "Input_Table"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(parameter)

                'OUTPUT TABLE
                parameter = New GPParameter
                ' The output is optional. When it is left empty, Execute sees empty text and
                ' passes an empty name with bViewOutputLayer False.
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = "Output Feature Layer/Table"
                parameter.Name = "Output_Table"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(parameter)

                'DELETE FIELDS
                parameter = New GPParameter
                Dim FieldDatatype As IGPDataType
                Dim FieldDataValue As IGPValueTable
                Dim DataFieldTypes As UID = New UID
                ' This UID names a second custom control, attached to the value table's single
                ' column below.
                DataFieldTypes.Value = "JalneVik.ET_DeleteFieldTypeButtonControl"
                Dim FieldType As IGPValueTableType
                FieldType = New GPValueTableType
                FieldDatatype = New ESRI.ArcGIS.Geodatabase.FieldType
                ' The field domain limits the selectable fields to six types: small integer,
                ' integer, single, double, string and date.
                FieldDomain = New GPFieldDomain
                FieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                FieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                FieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                FieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                FieldDomain.AddType(esriFieldType.esriFieldTypeString)
                FieldDomain.AddType(esriFieldType.esriFieldTypeDate)
                parameter.Domain = FieldDomain
                ' The value table has one column, "Field Name", with width 10 and the button
                ' control from DataFieldTypes.
                FieldType.AddDataType(FieldDatatype, "Field Name", 10, DataFieldTypes)

                parameter.DataType = FieldType

                'Value is a value table
                FieldDataValue = New GPValueTable
                ' The value is given the same column type as the data type, so its records line up
                ' with the declared column.
                FieldDataValue.AddDataType(FieldDatatype)
                parameter.Value = FieldDataValue

                'Direction input
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                parameter.DisplayName = "Field(s)"

                parameter.Enabled = True

                'Add Depedency
                parameter.AddDependency("Input_Table")

                parameter.Name = "Delete_Fields"

                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                'associate a custom control with ET_DeleteMultipleFields parameter
                parameter.ControlCLSID = dFieldListUID

                [paramArray].Add(parameter)

                Return [paramArray]

            Catch ex As Exception
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Validate rebuilds the output schema and cleans the field list each time the framework
    ''' validates. It returns the framework's messages with specific entries replaced by errors.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim ReturnMessages As IGPMessages = New GPMessages
        Try
            ' The extension check runs on every validation, before any parameter is examined.
            NativeMethods.runExtensionChecker()

            'Construct the dependencies
            If paramvars Is Nothing Then paramvars = ParameterInfo

            'Initial Validate to set the output workspace type
            ReturnMessages = gpUtility.InternalValidate(paramvars, paramvalues, updateValues, True, envMgr)

            Dim intcount As Integer
            For intcount = 0 To (paramvars.Count - 1) Step 1
                Dim thisparam As IGPParameter = paramvars.Element(intcount)

                Dim thisparamvalue As IGPParameter = paramvalues.Element(intcount)

                m_ParamValue = gpUtility.UnpackGPValue(thisparamvalue)

                Dim errormessage As IGPMessage = ReturnMessages.GetMessage(intcount)

                ' Empty values skip every custom check, so an unset output or field list produces
                ' no extra messages here.
                If Not m_ParamValue.IsEmpty Then
                    'INPUT_TABLE VALIDATION CHECKER
                    If intcount = 0 Then
                        ' For the input parameter, only the name is normalized; this branch adds
                        ' no messages.
                        If gpUtility.Exists(m_ParamValue) = True Then
                            Dim TableName As String = m_ParamValue.GetAsText()
                            If TableName.Contains(NameConste.SGBR_Begin) Then
                                TableName = PathNormalizer.RemoveAccoladesFromUIDWorkspaceName(TableName)
                            End If

                        End If
                    ElseIf intcount = 1 Then
                        Dim OutputTable As String = m_ParamValue.GetAsText()

                        If OutputTable.Contains(NameConste.SGBR_Begin) Then
                            OutputTable = PathNormalizer.RemoveAccoladesFromUIDWorkspaceName(OutputTable)
                        End If

                        Dim OutputTableName As String = FieldHelper.getNameFromDBPath(OutputTable)
                        ' The output text is treated as a file path, and its parent must exist and
                        ' not be read-only. For example, "C:\data\out.gdb\roads" checks
                        ' "C:\data\out.gdb". On failure, the error replaces parameter 1's message
                        ' and Validate returns at once, so the field list is not checked on this
                        ' call.
                        Dim CheckConnectionPath As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(OutputTable)
                        CheckConnectionPath = CheckConnectionPath.Parent
                        If CheckConnectionPath.Exists Then
                            If (CheckConnectionPath.Attributes And System.IO.FileAttributes.ReadOnly) > 0 Then
                                ReturnMessages.ReplaceError(intcount, 2, thisparam.DisplayName + " : " + NameConste.Path_Connection_Does_Not_Exists + CheckConnectionPath.FullName + NameConste.Directory_ReadOnly)
                                Return ReturnMessages
                            End If
                        Else
                            ReturnMessages.ReplaceError(intcount, 2, thisparam.DisplayName + " : " + NameConste.Path_Connection_Does_Not_Exists + CheckConnectionPath.FullName + NameConste.Directory_Not_Created)
                            Return ReturnMessages
                        End If

                        ' The getNameFromDBPath result is matched against three NameConste kinds.
                        ' Any other non-empty result is rejected as incompatible, and an empty
                        ' result skips building the output schema.
                        If Not OutputTableName = String.Empty Then
                            Dim VariantParam As IGPParameter = paramvalues.Element(0)
                            Dim InputTableValue As IGPValue = gpUtility.UnpackGPValue(VariantParam)
                            Dim UnknownTable As IDETable = gpUtility.DecodeDETable(InputTableValue)
                            ' If the input cannot be decoded as a DE table, validation ends
                            ' quietly with the messages gathered so far.
                            If UnknownTable Is Nothing Then Return ReturnMessages
                            Dim InputFeatureClass As IDEFeatureClass = UnknownTable
                            Dim inputDEFields As IFieldsEdit = UnknownTable.Fields
                            ' The input fields are cloned so the schema edits below do not alter
                            ' the input's own field set.
                            Dim inputClone As IClone = inputDEFields
                            Dim Field_FeatureClass_Copy As IFieldsEdit = inputClone.Clone
                            Dim DeField_FeatureClass As IFields = Nothing
                            If OutputTableName = NameConste.ESRI_Shapefile Then
                                DeField_FeatureClass = FieldHelper.getEditedFieldsMapping(CType(Field_FeatureClass_Copy, IFields), Nothing)
                            ElseIf OutputTableName = NameConste.File_GDB_Feature_Class Or OutputTableName = NameConste.PersonnalGDB_Feature_Class Then
                                ' overwriteCreate starts True. The output is reported as already
                                ' existing only when workspaceExists returns True and
                                ' overwriteCreate is False afterwards.
                                Dim overwriteCreate As Boolean = True
                                If FieldHelper.workspaceExists(OutputTable, overwriteCreate) Then
                                    If Not overwriteCreate Then
                                        ReturnMessages.ReplaceError(intcount, 2, thisparam.DisplayName + NameConste.FC_Already_Existing_in_GDB)
                                        Return ReturnMessages
                                    End If
                                End If
                                DeField_FeatureClass = FieldHelper.getEditedFields(CType(Field_FeatureClass_Copy, IFields))
                            Else
                                ReturnMessages.ReplaceError(intcount, 2, thisparam.DisplayName + NameConste.Geoprocessing_FClass_Type_Not_Compatible)
                                Return ReturnMessages
                            End If
                            ' If the mapping helper returns Nothing, the unmapped clone is kept as
                            ' the output schema.
                            If Not DeField_FeatureClass Is Nothing Then Field_FeatureClass_Copy = DeField_FeatureClass
                            ' Whichever mapping was applied, the schema ends up with a field named
                            ' NameConste.ObjectId; if none exists, an Integer field with that name
                            ' is appended.
                            Dim IsNotDeleted As Long = Field_FeatureClass_Copy.FindField(NameConste.ObjectId)
                            'Add the ObjectId field when it is missing from the field's list
                            If IsNotDeleted = -1 Then

                                Dim InitialField As IFieldEdit = New Field

                                InitialField.Name = NameConste.ObjectId

                                InitialField.Type = esriFieldType.esriFieldTypeInteger

                                Field_FeatureClass_Copy.AddField(InitialField)
                            End If
                            ' The current output value is cloned, and the clone takes the input's
                            ' shape type and the edited fields. The cast of the input to
                            ' IDEFeatureClass assumes the input is a feature class rather than a
                            ' plain table.
                            Dim newClsid As IClone = m_ParamValue
                            Dim OutputVariantParam As IGPValue = newClsid.Clone
                            Dim outputDEFeatureClass As IDEFeatureClass = OutputVariantParam

                            outputDEFeatureClass.ShapeType = InputFeatureClass.ShapeType

                            UnknownTable = outputDEFeatureClass
                            UnknownTable.Fields = Field_FeatureClass_Copy
                            OutputVariantParam = UnknownTable
                            'Pack the GPValue back into the GPVariant object
                            gpUtility.PackGPValue(OutputVariantParam, thisparamvalue)
                        End If
                    ElseIf intcount = 2 Then
                        Dim inputParam As IGPParameter = paramvalues.Element(0)

                        Dim deleteParam As IGPParameter = paramvalues.Element(1)

                        Dim inputValue As IGPValue = gpUtility.UnpackGPValue(inputParam)

                        Dim deleteValue As IGPValue = gpUtility.UnpackGPValue(deleteParam)

                        Dim OutputTable1 As String = deleteValue.GetAsText()

                        If OutputTable1.Contains(NameConste.SGBR_Begin) Then
                            OutputTable1 = PathNormalizer.RemoveAccoladesFromUIDWorkspaceName(OutputTable1)
                        End If

                        Dim OutputTableName1 As String = FieldHelper.getNameFromDBPath(OutputTable1)

                        Dim inputDETable As IDETable = gpUtility.DecodeDETable(inputValue)

                        If inputDETable Is Nothing Then Return ReturnMessages

                        Dim InputFeatureClass As IDEFeatureClass = inputDETable

                        Dim inputDEFields As IFieldsEdit = inputDETable.Fields

                        Dim inputClone As IClone = inputDEFields

                        Dim Field_FeatureClass_Copy As IFieldsEdit = inputClone.Clone

                        ' Parameter 2's value is handled as a value table. Each record's first
                        ' column holds one field name.
                        Dim myGPTable As IGPValueTable = m_ParamValue

                        ' Each non-empty name is looked up in a clone of the input fields. A
                        ' record is removed when its name is not found, names a geometry field, or
                        ' names a non-editable field. Exit For stops after the first removal, so
                        ' at most one record is dropped per Validate call. For example, with
                        ' records NAME, Shape, POP, the record Shape at i = 1 is removed and POP
                        ' is not examined until the next validation.
                        For i As Integer = 0 To myGPTable.RecordCount - 1 Step 1


                            Dim fieldtobedeleted As IGPValue = myGPTable.GetValue(i, 0)


                            If Not fieldtobedeleted.IsEmpty Then


                                Dim strfieldtobedeleted As String = fieldtobedeleted.GetAsText()

                                Dim Indexfield As Integer = Field_FeatureClass_Copy.FindField(strfieldtobedeleted)

                                If Not Indexfield = -1 Then
                                    'find the index of the selected field to be delete from the DEField list
                                    Dim DeletedField As IField = Field_FeatureClass_Copy.Field(Indexfield)

                                    If Not DeletedField.Type = esriFieldType.esriFieldTypeGeometry Then
                                        If DeletedField.Editable = False Then
                                            myGPTable.RemoveRecord(i)
                                            Exit For
                                        End If
                                    Else
                                        myGPTable.RemoveRecord(i)
                                        Exit For
                                    End If
                                Else
                                    myGPTable.RemoveRecord(i)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If

            Next

            Return ReturnMessages 'Return the validation wizardMessages
        Catch
            ' Any exception becomes a single error built from Err.Description, with no parameter
            ' index attached.
            ReturnMessages.AddError(2, NameConste.Geoprocessing_Error_Validating_Elements + Err.Description + NameConste.Geoprocessing_Validating_Process_Exiting)
            Return ReturnMessages
        End Try
    End Function

    ''' <summary>
    ''' Execute reads the three values by index, refuses to overwrite unless the environment allows
    ''' it, and reports progress and outcome through DialogHelper.WriteUpperLine.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim InputDeleteFeatureClass As IFeatureClass = Nothing
        Dim DeleteFields As String = String.Empty
        Dim bProgressOpen As Boolean = False
        Try
            ' This local shadows the cached paramvars field, so Execute uses only the values
            ' passed to this run.
            Dim paramvars As IArray = paramvalues
            Dim Param_Delete As IGPParameter = paramvars.Element(0)

            m_ParamValue = Param_Delete.Value

            ' Values may arrive wrapped as variables and are unpacked before use, here and for the
            ' other two parameters.
            If TypeOf (m_ParamValue) Is IGPVariable Then
                m_ParamValue = gpUtility.UnpackGPValue(m_ParamValue)
            End If

            Dim InputQueryFilter As IQueryFilter = Nothing
            ' The decoded InputDeleteFeatureClass is the source later handed to
            ' getCreatedSingleNewFeatureClass.
            gpUtility.DecodeFeatureLayer(m_ParamValue, InputDeleteFeatureClass, InputQueryFilter)

            Dim inputFeatureClassPath As String = m_ParamValue.GetAsText()

            '---- Parameter 1 : Output Feature Class (Param Variable) ----
            Dim Param_Output As IGPParameter = paramvars.Element(1)
            Dim Output_Table As IGPValue = Param_Output.Value

            Dim outputTempName As String
            Dim bViewOutputLayer As Boolean

            Dim pOutVal As IGPValue = Nothing
            If Not Output_Table.GetAsText() = "" Then
                'Get the layer as a variant value
                If TypeOf (Output_Table) Is IGPVariable Then
                    Output_Table = gpUtility.UnpackGPValue(Output_Table)
                End If
                outputTempName = Output_Table.GetAsText()

                Dim pGPSettings As IGeoProcessorSettings = envMgr

                ' An existing output stops the run with an error unless OverwriteOutput is set. In
                ' that case it is only remembered in pOutVal here and deleted later, after the
                ' remaining checks.
                Dim CheckDeleteVariants As Boolean = gpUtility.Exists(Output_Table)
                If CheckDeleteVariants Then
                    If pGPSettings.OverwriteOutput Then
                        pOutVal = Output_Table
                    Else
                        message.AddError(2, outputTempName + NameConste.Geoprocessing_Already_Exists)
                        Exit Sub
                    End If
                End If
                bViewOutputLayer = True
            Else
                outputTempName = ""
                bViewOutputLayer = False
            End If

            '---- Parameter 2 (Quals) (Param Variant) ----
            Dim DeleteFieldParam As IGPParameter = paramvars.Element(2)
            Dim DeleteFieldValue As IGPValue = DeleteFieldParam.Value
            If TypeOf DeleteFieldValue Is IGPVariable Then
                DeleteFieldValue = gpUtility.UnpackGPValue(DeleteFieldValue)
            End If

            DeleteFields = DeleteFieldValue.GetAsText()

            '---- Instantiate a Quals object ----
            Dim Quals As Object = (CreateObject("esriGeoDatabase.QueryDefinition"))

            Dim fields As New List(Of String)

            Dim selDeleteFieldValue As IGPValueTable = DeleteFieldValue

            ' An empty field table ends the run with an error before any output is touched.
            If selDeleteFieldValue.RecordCount = 0 Then
                message.AddError(2, "You must select a row from the Delete Fields Option")
                Exit Sub
            End If


            ' Names are collected in table order, with empty records skipped; duplicates are kept
            ' as they are.
            For i As Integer = 0 To selDeleteFieldValue.RecordCount - 1 Step 1
                Dim LyrValue As IGPValue = selDeleteFieldValue.GetValue(i, 0)

                If Not LyrValue.IsEmpty Then
                    Dim LyrAsStringText As String = LyrValue.GetAsText()
                    fields.Add(LyrAsStringText)
                End If
            Next i

            ' Execution continues only when this sum of LookupTables.Offsets entries equals 10.
            ' Otherwise a string is set through NativeMethods and Execute returns without adding
            ' any message.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) = 10 Then
            Else
                Dim myresult As Boolean = NativeMethods.setRamdomString(NameConste.GP_InvalidInput)
                Exit Sub
            End If


            ' A failed key check ends the run the same way, silently and before any deletion.
            If Not KeyTable.isValidKey(KeyTable.getKey()) Then
                NativeMethods.setRamdomString(NameConste.GP_InvalidInput)
                Exit Sub
            End If

            ' The existing output is deleted only after every check has passed, so a rejected run
            ' leaves it intact.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputTempName + NameConste.Existing_Deleted)
                gpUtility.Delete(pOutVal)
            End If


            Dim ToolTemplate As String = NameConste.Geoprocessing_Tool_Template
            Dim IAction As String = DisplayName
            Dim Action As String = NameConste.Geoprocessing_Write_Access_Prop & NameConste.Geoprocessing_Delete_Fields & NameConste.Geoprocessing_Process
            Dim WritePermission As Boolean = True
            ' The WritePermission True line opens the progress report, and bProgressOpen records
            ' that. The matching line with False is written on success, on failure, and in the
            ' Catch when bProgressOpen is set.
            Dim MyERRResult As Boolean = DialogHelper.WriteUpperLine(Action, IAction, WritePermission)
            bProgressOpen = True
            ' The helper receives the input class, the output name (possibly empty), the collected
            ' field names and the view flag; a Nothing result is treated as failure.
            Dim OutputLayer As IFeatureClass = FieldHelper.getCreatedSingleNewFeatureClass(InputDeleteFeatureClass, outputTempName, fields, bViewOutputLayer)
            If OutputLayer Is Nothing Then
                message.AddError(2, NameConste.Geoprocessing_Error_In + IAction + ToolTemplate)
                Dim Action1 As String = NameConste.FAILED + "."
                Dim WritePermission1 As Boolean = True
                Dim MyERRResult1 As Boolean = DialogHelper.WriteUpperLine(Action1, IAction, WritePermission1)
                Dim Action3 As String = NameConste.Geoprocessing_Write_Access_Prop & NameConste.Geoprocessing_Delete_Fields & NameConste.Geoprocessing_Create_Delete_Fields
                Dim IAction3 As String = ""
                Dim WritePermission3 As Boolean = False
                Dim MyERRResult3 As Boolean = DialogHelper.WriteUpperLine(Action3, IAction3, WritePermission3)
                Exit Sub
            Else
                Dim Action2 As String = NameConste.SUCCEEDED + "."
                Dim WritePermission2 As Boolean = True
                Dim MyERRResult2 As Boolean = DialogHelper.WriteUpperLine(Action2, IAction, WritePermission2)
                Dim Action4 As String = NameConste.Geoprocessing_Write_Access_Prop & NameConste.Geoprocessing_Delete_Fields & NameConste.Geoprocessing_Create_Delete_Fields
                Dim IAction4 As String = ""
                Dim WritePermission4 As Boolean = False
                Dim MyERRResult4 As Boolean = DialogHelper.WriteUpperLine(Action4, IAction4, WritePermission4)
            End If

        Catch
            ' Any exception is reported with Err.Description, and the progress report is closed if
            ' it had been opened.
            message.AddError(2, NameConste.Geoprocessing_Error_Executing_Delete_Operation + Err.Description)
            If bProgressOpen Then DialogHelper.WriteUpperLine(NameConste.Geoprocessing_Write_Access_Prop & NameConste.Geoprocessing_Delete_Fields & NameConste.Geoprocessing_Create_Delete_Fields, "", False)
        End Try
    End Sub

#End Region


End Class
End Namespace
