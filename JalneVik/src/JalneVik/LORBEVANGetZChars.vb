' Defines a geoprocessing tool that reads a Z-aware polyline or polygon layer and has
' FeatureClassBuilder.GetZChar write a new feature class from it, using two optional whole numbers
' and an optional distance. ParameterInfo sets five parameters at fixed positions: input layer,
' output feature class, lower bound, upper bound and distance. Validate and Execute both read
' paramvalues by those same positions, so the order in ParameterInfo must not change. Validate
' checks the input for Z values, builds the output schema and packs it into the output parameter.
' Execute parses the values, applies two gate checks, removes an output it may overwrite, and runs
' the builder. The field m_pWorkspaceLayer is reused in both methods as a scratch slot for
' whichever parameter is being read, so after a call it only holds the last value touched.
Imports System.Text
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' The tool is created with no arguments. The constructor only makes the GPUtilities instance that
''' both Validate and Execute use to unpack, decode, test, delete and pack parameter values.
''' </summary>
Public Class LORBEVANGetZChars
    Implements IGPFunction, IGPToolBackground

    ' Current parameter value.
    Private m_pWorkspaceLayer As IGPValue
    ''' <summary>
    ''' This holds the ParameterInfo array. Execute reads the values it was given from a local
    ''' array, so Validate always reads the definitions.
    ''' </summary>
    Private m_pArrayParameters As IArray
    ' Utility object.
    Private m_pUtils As GPUtilities

    ' Constructor.
    Public Sub New()
        ' This one utility object is kept for the life of the tool instance and shared by every
        ' call.
        Me.m_pUtils = New GPUtilitiesClass()
    End Sub
#Region "IGPFunction Members"
    ' Determines if the tool can run in the background.
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' Each read asks NativeMethods again. The setter keeps nothing, so assigning this
            ' property never changes what it returns.
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    ' The display name of the tool.
    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' Execute also uses this text as DatasetName, passing it to GetZChar, to the progress
            ' dialog and to the failure message.
            Return ResourceLoader.GetString(23480)
        End Get
    End Property
    ' The Toolbox name.
    ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            ' The toolbox name object comes from NameFactory for the id given here.
            Return CType(NameFactory.CreateName(61), IName)
        End Get
    End Property
    ' Help context.
    ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            ' A fixed context id inside the help file returned below.
            Return 1068
        End Get
    End Property
    ' Location to help file.
    ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The application directory path and the resource string are joined with no separator
            ' added, so the resource string must supply any path separator that is needed.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    ' Local Metadata file.
    ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(187531)
        End Get
    End Property
    ' The name of the tool.
    ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3984)
        End Get
    End Property
    ' Custom dialog class ID.
    ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing means the tool supplies no custom dialog class.
            Return Nothing
        End Get
    End Property
    ' Executes the tool.
    Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        ' This stays Nothing until DecodeFeatureLayer fills it from parameter 0. GetZChar then
        ' receives it as the source features.
        Dim pInPolygons As IFeatureClass = Nothing
        ' Set to True once the progress dialog has been opened, so that the Catch block closes the
        ' dialog only when it was actually opened.
        Dim bProgressOpen As Boolean = False
        Try
            ' Positions 0 to 4 in this array follow the order in which ParameterInfo adds the
            ' parameters.
            Dim m_pArrayParameters As IArray = paramvalues
            ' variable 1 --> input polygon
            Dim param = CType(m_pArrayParameters.Element(0), IGPParameter)
            m_pWorkspaceLayer = param.Value
            ' A value bound to a model variable arrives wrapped as an IGPVariable. Unpacking it
            ' first gives the real dataset or number, and the same step is repeated for every
            ' parameter below.
            If TypeOf m_pWorkspaceLayer Is IGPVariable Then
                m_pWorkspaceLayer = Me.m_pUtils.UnpackGPValue(m_pWorkspaceLayer)
            End If
            ' No query filter is asked for. Only the feature class reached through the layer is
            ' kept in pInPolygons.
            Me.m_pUtils.DecodeFeatureLayer(m_pWorkspaceLayer, pInPolygons, Nothing)

            ' variable 2 --> output result
            param = CType(m_pArrayParameters.Element(1), IGPParameter)
            m_pWorkspaceLayer = param.Value
            If TypeOf m_pWorkspaceLayer Is IGPVariable Then
                m_pWorkspaceLayer = Me.m_pUtils.UnpackGPValue(m_pWorkspaceLayer)
            End If
            ' The output path text is used both as the target path for GetZChar and as the prefix
            ' of the overwrite messages.
            Dim sOutput As String = m_pWorkspaceLayer.GetAsText()
            ' Check if existing.
            Dim gpSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            Dim pOutVal As IGPValue = Nothing
            ' If the output already exists and overwriting is allowed, it is kept in pOutVal for
            ' deletion later. If overwriting is not allowed, an error is added and the method
            ' returns before any later parameter is read. If the output does not exist, pOutVal
            ' stays Nothing and nothing is deleted.
            If Me.m_pUtils.Exists(m_pWorkspaceLayer) Then
                If gpSettings.OverwriteOutput Then
                    pOutVal = m_pWorkspaceLayer
                Else
                    message.AddError(2, sOutput & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ' variable 3 --> min zentimeters
            param = CType(m_pArrayParameters.Element(2), IGPParameter)
            m_pWorkspaceLayer = param.Value
            If TypeOf m_pWorkspaceLayer Is IGPVariable Then
                m_pWorkspaceLayer = Me.m_pUtils.UnpackGPValue(m_pWorkspaceLayer)
            End If
            Dim dzaehle1 As Integer
            ' An empty value becomes 2. Otherwise the text is converted with CInt, so "5" gives 5.
            ' Text that cannot be converted raises an exception, which the Catch block reports.
            If Len(m_pWorkspaceLayer.GetAsText()) = 0 Then
                dzaehle1 = 2
            Else
                dzaehle1 = CInt(m_pWorkspaceLayer.GetAsText())
            End If


            ' variable 4 --> max zentimeters
            param = CType(m_pArrayParameters.Element(3), IGPParameter)
            m_pWorkspaceLayer = param.Value
            If TypeOf m_pWorkspaceLayer Is IGPVariable Then
                m_pWorkspaceLayer = Me.m_pUtils.UnpackGPValue(m_pWorkspaceLayer)
            End If
            Dim dzaehle2 As Integer
            ' The upper bound uses the same rule, with 2 as the default when the value is empty.
            If Len(m_pWorkspaceLayer.GetAsText()) = 0 Then
                dzaehle2 = 2
            Else
                dzaehle2 = CInt(m_pWorkspaceLayer.GetAsText())
            End If

            ' variable 5 --> maximum distance
            param = CType(m_pArrayParameters.Element(4), IGPParameter)
            m_pWorkspaceLayer = param.Value
            If TypeOf m_pWorkspaceLayer Is IGPVariable Then
                m_pWorkspaceLayer = Me.m_pUtils.UnpackGPValue(m_pWorkspaceLayer)
            End If
            Dim dabstand As Double
            ' Numeric text such as "12.5" gives 12.5. Empty or non-numeric text gives
            ' -1000000000.0, which is passed to GetZChar unchanged.
            If IsNumeric(m_pWorkspaceLayer.GetAsText()) Then
                dabstand = CDbl(m_pWorkspaceLayer.GetAsText())
            Else
                dabstand = -1000000000.0
            End If

            Dim bShown As Boolean
            ' Two gate checks follow. The first adds four entries from LookupTables.Offsets,
            ' counting entry 5 twice, and requires the total to be exactly 10. If either gate
            ' fails, a message box is shown and the method returns without adding any
            ' geoprocessing message. Both gates run after the existence check but before the
            ' deletion, so an existing output is left in place when a gate fails.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                bShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' The second gate passes the current extension status from KeyTable to HasExtension
            ' and stops the tool when the result is False.
            If KeyTable.HasExtension(KeyTable.GetExtensionStatus()) = False Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The old output is deleted only here, after every check has passed, and a warning is
            ' logged first so the overwrite is recorded.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sOutput & ResourceLoader.GetString(153542))
                Me.m_pUtils.Delete(pOutVal)
            End If

            ' LayerString is used only in the error message for a failed build.
            Dim LayerString As String = ResourceLoader.GetString(155425)
            Dim DatasetName As String = Me.DisplayName
            ' The progress dialog opens at this point. From here on, every exit path makes a
            ' closing UpdateLayer call with an empty name and False.
            DialogHelper.UpdateLayer(ResourceLoader.GetString(155480), DatasetName, True)
            bProgressOpen = True

            ' Build the Z characteristics.
            Dim pOutPolyLayer As IFeatureClass = Nothing
            Dim isok As Boolean
            ' Success is judged by whether GetZChar filled pOutPolyLayer, not by the Boolean it
            ' returns.
            isok = FeatureClassBuilder.GetZChar(pInPolygons, True, sOutput, pOutPolyLayer, DatasetName, dzaehle1, dzaehle2, dabstand)
            If pOutPolyLayer Is Nothing Then
                ' On failure the tool adds an error built from the dataset name, shows a failure
                ' state in the dialog, then closes the dialog before returning.
                message.AddError(2, ResourceLoader.GetString(153836) & DatasetName & LayerString)

                DialogHelper.UpdateLayer(ResourceLoader.GetString(54021), DatasetName, True)
                DialogHelper.UpdateLayer(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' Add results to a layer to ArcMap.
            DialogHelper.UpdateLayer(ResourceLoader.GetString(54127), DatasetName, True)
            DialogHelper.UpdateLayer(ResourceLoader.GetString(54036), "", False)
        Catch ex As Exception
            ' Any exception from the steps above ends here. Err.Description supplies the text of
            ' the caught exception.
            message.AddError(2, ResourceLoader.GetString(187606) & Err.Description)
            ' The dialog is closed only if it was opened before the exception, so a failure during
            ' parameter reading does not try to close a dialog that never opened.
            If bProgressOpen Then DialogHelper.UpdateLayer(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
    ' Returns messages.
    Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' This is filled only for parameter 0, when the input already exists, so that its Z
        ' awareness can be tested.
        Dim pGeoFC As IFeatureClass = Nothing
        Dim gpParameter As IGPParameter
        Dim gpMessage As IGPMessage
        ' This starting collection is replaced by the result of InternalValidate. It matters only
        ' if an exception occurs before that call.
        Dim gpMessages As IGPMessages = New GPMessagesClass()
        Try
            ' NativeMethods.Prepare runs at the start of every validation pass, before any
            ' parameter is touched.
            NativeMethods.Prepare()
            ' The parameter array is taken from ParameterInfo only the first time and kept after
            ' Execute runs.
            If Me.m_pArrayParameters Is Nothing Then
                ' Get the parameter information.
                Me.m_pArrayParameters = Me.ParameterInfo
            End If
            ' Let the utility perform validation as well.
            gpMessages = m_pUtils.InternalValidate(Me.m_pArrayParameters, paramvalues, updateValues, True, envMgr)
            ' The loop runs over the definitions while indexing paramvalues at the same position.
            ' Both arrays must therefore have the same length and order. ReplaceError(i, ...)
            ' attaches its message to parameter i.
            Dim i As Integer
            For i = 0 To Me.m_pArrayParameters.Count - 1
                gpParameter = CType(Me.m_pArrayParameters.Element(i), IGPParameter)
                Dim param = CType(paramvalues.Element(i), IGPParameter)
                ' Every value is unpacked, whether or not it is wrapped in a model variable,
                ' before it is tested.
                m_pWorkspaceLayer = m_pUtils.UnpackGPValue(param)
                gpMessage = gpMessages.GetMessage(i)

                ' Empty values get no custom checks. An optional parameter left blank is therefore
                ' only checked by InternalValidate and the parameter domains.
                If Not m_pWorkspaceLayer.IsEmpty Then
                    If i = 0 Then
                        ' For an existing dataset the feature class is opened and tested for Z
                        ' awareness. A failure returns at once, so later parameters get no custom
                        ' checks in this pass.
                        If m_pUtils.Exists(m_pWorkspaceLayer) Then
                            Dim layerLocation As String = m_pWorkspaceLayer.GetAsText()
                            ' Check that the input is not an Environment Setting.
                            If layerLocation.Contains(ResourceLoader.GetString(53818)) Then
                                layerLocation = PathNormalizer.ReplaceEnvSetting(layerLocation)
                            End If
                            ' Open the input feature class or table that is not a layer.
                            Dim queryFilter As IQueryFilter = Nothing
                            m_pUtils.DecodeFeatureLayer(m_pWorkspaceLayer, pGeoFC, queryFilter)
                            If Not NativeMethods.IsZAwareFeatureClass(pGeoFC) Then
                                gpMessages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(187445))
                                Return gpMessages
                            End If
                        Else
                            ' For a dataset that does not exist yet, Z presence is read from its
                            ' data element. A value that is not an IDEFeatureClass makes CType
                            ' throw, and the Catch block turns that into the generic error.
                            Dim pDEFC As IDEFeatureClass = CType(m_pWorkspaceLayer, IDEFeatureClass)
                            If Not pDEFC.HasZ Then
                                gpMessages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(187445))
                                Return gpMessages
                            End If
                        End If

                    ElseIf i = 1 Then
                        ' The output parameter gets its schema derived here, so that later tools
                        ' in a model can see the output's fields before Execute runs.
                        Dim layerLocation As String = m_pWorkspaceLayer.GetAsText()
                        ' Check that the input is not an Environment Setting.
                        If layerLocation.Contains(ResourceLoader.GetString(53818)) Then
                            layerLocation = PathNormalizer.ReplaceEnvSetting(layerLocation)
                        End If
                        Dim fName As String = ""
                        ' The output file name without its extension chooses the field template
                        ' below. An empty name skips the schema step completely.
                        fName = FieldHelper.GetFilenameWithoutExtension(layerLocation)
                        If Not fName = String.Empty Then
                            ' input feature class
                            Dim myPainFC As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            ' The field layout is taken from the input at position 0 of
                            ' paramvalues, not from the output value.
                            Dim mypFeatureClass = m_pUtils.UnpackGPValue(myPainFC)


                            Dim pFeatureClass As IDETable
                            Dim inDEFC As IDEFeatureClass
                            Dim DEFields As IFieldsEdit, DEFieldsnew As IFieldsEdit
                            Dim oArr As IFields

                            pFeatureClass = m_pUtils.DecodeDETable(mypFeatureClass)
                            ' If the input cannot be decoded as a table element, validation stops
                            ' and returns the messages gathered so far.
                            If pFeatureClass Is Nothing Then Return gpMessages
                            inDEFC = CType(pFeatureClass, IDEFeatureClass)

                            Dim pOutDS As ESRI.ArcGIS.esriSystem.IClone
                            DEFields = CType(pFeatureClass.Fields, IFieldsEdit)

                            ' The input fields are cloned, so the AddField calls below change the
                            ' copy and not the input's own description.
                            pOutDS = CType(DEFields, IClone)
                            DEFieldsnew = CType(pOutDS.Clone, IFieldsEdit)
                            oArr = Nothing
                            ' Three names are accepted. The first takes its fields from
                            ' ConnectFieldList. The second and third pass the min/max Z check and
                            ' then take GetEmptyFieldList. Any other name gets an error and
                            ' returns.
                            If fName = ResourceLoader.GetString(62093) Then
                                oArr = FieldHelper.ConnectFieldList(CType(DEFieldsnew, IFields), Nothing)
                            ElseIf fName = ResourceLoader.GetString(66182) Or fName = ResourceLoader.GetString(62112) Then
                                Dim pArrayMinMaxZMmM As Boolean = True
                                ' The flag starts as True. An error is raised only when
                                ' CheckMinMaxZ returns True and has set the flag to False.
                                If FieldHelper.CheckMinMaxZ(layerLocation, pArrayMinMaxZMmM) Then
                                    If pArrayMinMaxZMmM = False Then
                                        gpMessages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(155214))
                                        Return gpMessages
                                    End If
                                End If
                                oArr = FieldHelper.GetEmptyFieldList(CType(DEFieldsnew, IFields))
                            Else
                                gpMessages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(155366))
                                Return gpMessages
                            End If
                            ' When the helper returns Nothing, the cloned input fields are kept as
                            ' the template.
                            If Not oArr Is Nothing Then
                                DEFieldsnew = CType(oArr, IFieldsEdit)
                            End If

                            ' Each of the twelve named double fields is added only when FindField
                            ' returns -1. A name that is already in the template is therefore
                            ' neither added twice nor changed in type.
                            Dim fieldIndex As Long = DEFieldsnew.FindField(ResourceLoader.GetString(117709))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117709)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            ' The order of these blocks sets the order in which the missing fields
                            ' are appended to the output schema.
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117728))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117728)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If

                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117747))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117747)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117758))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117758)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117769))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117769)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117782))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117782)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117799))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117799)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If

                            ' The same rule applies here: look the name up, and add it as a double
                            ' field only if FindField returns -1.
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117808))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117808)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117821))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117821)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117838))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117838)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117859))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117859)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If
                            fieldIndex = DEFieldsnew.FindField(ResourceLoader.GetString(117874))
                            If fieldIndex = -1 Then
                                Dim fieldEdit2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit2.Name_2 = ResourceLoader.GetString(117874)
                                fieldEdit2.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                DEFieldsnew.AddField(fieldEdit2)
                            End If

                            ' The output value is cloned before it is edited. Its shape type is
                            ' always set to polyline, whether the input is a polygon or a
                            ' polyline.
                            pOutDS = CType(m_pWorkspaceLayer, IClone)
                            Dim p_OutDS As IGPValue = CType(pOutDS.Clone, IGPValue)


                            Dim pLayerDE As IDEFeatureClass = CType(p_OutDS, IDEFeatureClass)
                            pLayerDE.ShapeType = esriGeometryType.esriGeometryPolyline

                            Dim pTable As IDETable = CType(pLayerDE, IDETable)
                            ' Fields is set through IDETable on the same cloned object, so p_OutDS
                            ' carries both the shape type and the new fields.
                            pTable.Fields = CType(DEFieldsnew, IFields)
                            p_OutDS = CType(pTable, IGPValue)

                            ' PackGPValue writes the edited description back into the output
                            ' parameter of paramvalues, which is where the derived schema becomes
                            ' visible.
                            Call Me.m_pUtils.PackGPValue(p_OutDS, param)

                        End If


                    ElseIf i = 2 Then

                    ElseIf i = 3 Then


                    ElseIf i = 4 Then


                        ' Only a negative distance is rejected, so "-5" is an error and "0" is
                        ' accepted. The loop goes on after the error. Positions 2 and 3 have no
                        ' checks of their own here and rely on their numeric domains.
                        If CDbl(m_pWorkspaceLayer.GetAsText()) < 0 Then
                            ' The distance is negative.
                            gpMessages.ReplaceError(i, 2, gpParameter.DisplayName & ResourceLoader.GetString(153445))
                        End If

                    End If
                End If
            Next i
            ' The returned messages include both the InternalValidate results and any errors that
            ' replaced them above.
            Return gpMessages
        Catch ex As Exception
            ' Any exception during validation adds one generic error that wraps the exception
            ' text.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gpMessages
        End Try
    End Function
    ' Renderer associated to the output (optional).
    Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No renderer is supplied for the output.
        Return Nothing
    End Function
    ' Used to determine if tool is licensed to execute.
    Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Whether the tool may run is left entirely to KeyTable.
        Return KeyTable.IsLicensed()

    End Function
    ' The parameters for this function.
    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any failure while building the parameters returns Nothing. Validate then stores
            ' Nothing, reading Count throws, and Validate reports its generic error.
            Try
                ' Create an IArray which is a collection of parameters
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass()
                ' Input FeatureClass.
                Dim FeatureLayerFilter As IGPFeatureClassDomain
                ' Parameter 0 is required, and its domain only accepts polyline and polygon
                ' feature classes.
                Dim inFC As IGPParameterEdit = New GPParameterClass()
                With inFC
                    FeatureLayerFilter = New GPFeatureClassDomainClass
                    ' set here the filter
                    '-----------------------
                    FeatureLayerFilter.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                    FeatureLayerFilter.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                    '-----------------------
                    .DataType = New GPFeatureLayerType
                    .Domain = CType(FeatureLayerFilter, IGPDomain)
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(153949)
                    .Name = ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameters.Add(inFC)


                ' Output FeatureClass.
                Dim outFC As IGPParameterEdit = New GPParameterClass()
                With outFC
                    ' The output value is a DEFeatureClass, which is what lets Validate cast it to
                    ' IDEFeatureClass and set its shape type and fields.
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Name = ResourceLoader.GetString(154044)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameters.Add(outFC)

                ' minimum zentimeters
                Dim lowerBoundParam As IGPParameterEdit = New GPParameterClass
                ' Parameter 2 is the optional lower bound that Execute reads as dzaehle1.
                With lowerBoundParam
                    .DataType = New GPLongType
                    .Value = New GPLong()
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160513)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160626)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                    Dim longDomain1 As IGPNumericDomain
                    longDomain1 = New GPNumericDomainClass
                    ' An empty value is allowed, and Execute then uses 2. The inclusive limits
                    ' allow 0 through 8.
                    longDomain1.AllowEmpty = True
                    longDomain1.LowLimit = 0
                    longDomain1.LowLimitInclusive = True
                    longDomain1.SetHighLimit(True, 8)
                    .Domain = CType(longDomain1, IGPDomain)

                End With
                parameters.Add(lowerBoundParam)

                ' maximum zentimeters
                Dim upperBoundParam As IGPParameterEdit = New GPParameterClass
                ' The upper bound uses the same 0 to 8 inclusive domain and the same empty
                ' default. No shown code checks that it is at least the lower bound.
                With upperBoundParam
                    .DataType = New GPLongType
                    .Value = New GPLong()
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(160659)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(160774)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                    Dim longDomain2 As IGPNumericDomain
                    longDomain2 = New GPNumericDomainClass
                    longDomain2.AllowEmpty = True
                    longDomain2.LowLimit = 0
                    longDomain2.LowLimitInclusive = True
                    longDomain2.SetHighLimit(True, 8)
                    .Domain = CType(longDomain2, IGPDomain)

                End With
                parameters.Add(upperBoundParam)


                ' distance for softwired zcharacter percentage
                Dim distanceParam As IGPParameterEdit = New GPParameterClass
                ' The distance has no domain. Validate rejects negative values, and an empty value
                ' reaches Execute and is replaced by the sentinel there.
                With distanceParam
                    .DataType = New GPDoubleType
                    .Value = New GPDouble()
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(187568)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(187593)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                End With
                parameters.Add(distanceParam)


                ' The array holds five parameters in the order that Execute and Validate index
                ' them.
                Return parameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

#End Region
End Class
End Namespace
