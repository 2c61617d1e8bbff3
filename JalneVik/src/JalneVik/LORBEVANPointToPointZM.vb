' Defines a geoprocessing tool that reads a point feature layer and writes a new point feature
' class whose Z and M flags depend on whether two optional numeric fields are found. ParameterInfo
' builds four parameters in a fixed order: input layer, output class, then two field picks that
' depend on the input. Validate checks them and rewrites the output definition. Execute reads the
' same four positions, handles an existing output, runs the license checks and hands the work to
' CreatePointToPointZ. Validate caches the definitions in m_ParamTemplate, and both methods reuse
' m_ParamValue as scratch for whichever parameter they are handling.
Imports System.Text
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace JalneVik
Public Class LORBEVANPointToPointZM
    Implements IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    ''' <summary>
    ''' Scratch slot for the unpacked value now being handled; each parameter overwrites it, so
    ''' after a call it holds whatever was touched last and carries no state between calls.
    ''' </summary>
    Private m_ParamValue As IGPValue
    ''' <summary>
    ''' Filled lazily on the first Validate call and reused afterwards; Execute never reads it.
    ''' </summary>
    Private m_ParamTemplate As IArray
    Private m_GPUtilities As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' The getter defers to the native check, and the setter discards its value, so callers cannot
    ''' change what this reports.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return App.NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            ' All user-visible text comes from the resource table by numeric key, here and
            ' throughout the class.
            Return App.ResourceLoader.GetString(15223)
        End Get
    End Property
    Private ReadOnly Property FullName As IName Implements IGPFunction.FullName
        Get
            Return App.NameFactory.CreateFunctionName(24)
        End Get
    End Property
    Private ReadOnly Property HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 1033
        End Get
    End Property
    Private ReadOnly Property HelpFile As String Implements IGPFunction.HelpFile
        Get
            Return App.AppServices.ApplicationInstance.Info.DirectoryPath & App.ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return App.ResourceLoader.GetString(162269)
        End Get
    End Property
    Private ReadOnly Property Name As String Implements IGPFunction.Name
        Get
            Return App.ResourceLoader.GetString(2895)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' No custom renderer is supplied for any parameter.
    ''' </summary>
    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return App.KeyTable.IsLicensed()
    End Function
    ''' <summary>
    ''' Builds a fresh array on each call; the position of each parameter matters, because Validate
    ''' and Execute read them by index (0 input, 1 output, 2 and 3 fields). If any step throws,
    ''' Nothing is returned rather than a partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            ' This single UID object is given as ControlCLSID to both field parameters below.
            Dim pUID As UID = New UIDClass
            Try
                pUID.Value = App.ResourceLoader.GetString(152444)

                Dim pParameters As IArray = New ArrayClass
                Dim pParam As IGPParameterEdit

                pParam = New GPParameter
                ' Restricts the input to layers with point geometry.
                Dim pFLDom As IGPFeatureClassDomain = New GPFeatureClassDomain
                pFLDom.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)

                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFLDom
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = App.ResourceLoader.GetString(153949)
                pParam.Name = App.ResourceLoader.GetString(153976)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                pParam = New GPParameter
                ' The output is a feature class definition with no domain; its shape type and Z/M
                ' flags are set later by Validate.
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = App.ResourceLoader.GetString(154003)
                pParam.Enabled = True
                pParam.Name = App.ResourceLoader.GetString(154044)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                pParam = New GPParameter
                pParam.DataType = New FieldType
                Dim pDom As IGPFieldDomain = New GPFieldDomain
                ' Only these four numeric field types can be picked.
                pDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pDom.AddType(esriFieldType.esriFieldTypeInteger)
                pDom.AddType(esriFieldType.esriFieldTypeSingle)
                pDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pDom
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = App.ResourceLoader.GetString(162316)
                pParam.Enabled = True
                ' Depends on the parameter whose Name uses the same key 153976, the input layer,
                ' so the field list is drawn from the chosen layer.
                pParam.AddDependency(App.ResourceLoader.GetString(153976))
                pParam.Name = App.ResourceLoader.GetString(161758)
                ' Optional; left empty, Validate's FindField gives -1 and the output gets HasZ
                ' False.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pUID
                pParameters.Add(pParam)

                pParam = New GPParameter
                pParam.DataType = New FieldType
                ' A new domain object is made rather than reusing the previous one, so the two
                ' field parameters do not share one domain instance.
                pDom = New GPFieldDomain
                pDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pDom.AddType(esriFieldType.esriFieldTypeInteger)
                pDom.AddType(esriFieldType.esriFieldTypeSingle)
                pDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pDom
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = App.ResourceLoader.GetString(162343)
                pParam.Enabled = True
                pParam.AddDependency(App.ResourceLoader.GetString(153976))
                pParam.Name = App.ResourceLoader.GetString(161917)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pUID
                pParameters.Add(pParam)

                Return pParameters
            Catch Ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks through InternalValidate first, then walks every parameter by
    ''' index. Only index 1, the output, is rewritten, using the input's fields and the two field
    ''' picks. Message i in MsgRes belongs to parameter i, which is why ReplaceError is called with
    ''' the loop index.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pFC As IFeatureClass = Nothing

        Dim MsgRes As IGPMessages = New GPMessagesClass
        Dim Param, pValueTable, QueryParam, FieldsParam, NewFieldParam As IGPParameter
        Dim gpV, NewFieldValue, gpQuery_Param, gpValue As IGPValue
        Dim QueryPth As String
        Dim pMessages As String = String.Empty
        Dim FieldName As String
        Dim QName As String
        Try
            ' Called before anything else on every validation pass.
            App.NativeMethods.Initialize()
            ' Parameter definitions are built once and cached in m_ParamTemplate. Execute reads the run-time
            ' values from a local array.
            If m_ParamTemplate Is Nothing Then m_ParamTemplate = ParameterInfo
            MsgRes = m_GPUtilities.InternalValidate(m_ParamTemplate, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_ParamTemplate.Count - 1
                Param = m_ParamTemplate.Element(i)
                ' Element i of paramvalues is paired with element i of m_ParamTemplate, so both arrays must
                ' keep the same order.
                pValueTable = paramvalues.Element(i)
                m_ParamValue = m_GPUtilities.UnpackGPValue(pValueTable)

                Dim pErr As IGPMessage = MsgRes.GetMessage(i)

                ' Empty values are skipped, so the output definition is not rebuilt until the
                ' output parameter has a value.
                If Not m_ParamValue.IsEmpty Then

                    If i = 0 Then
                        If m_GPUtilities.Exists(m_ParamValue) Then
                            pMessages = m_ParamValue.GetAsText()
                            If pMessages.Contains(App.ResourceLoader.GetString(53818)) Then
                                pMessages = App.PathNormalizer.NormalizeGdbPath(pMessages)
                            End If
                        End If

                    ElseIf i = 1 Then

                        ' The output path text is normalized when it contains the resource marker,
                        ' before the workspace type is looked up from it.
                        pMessages = m_ParamValue.GetAsText()
                        If pMessages.Contains(App.ResourceLoader.GetString(53818)) Then
                            pMessages = App.PathNormalizer.NormalizeGdbPath(pMessages)
                        End If

                        ' An empty result means the workspace kind was not recognized; the whole
                        ' rewrite is then skipped and the output keeps its current definition.
                        QName = App.FieldHelper.GetWorkspaceType(pMessages)

                        If Not QName = String.Empty Then

                            '  ''''''''''''''''''''''''''''''''''''''''''''geodatabase replace
                            QueryParam = paramvalues.Element(0)
                            ' The input value at element 0 is decoded as a table definition; if
                            ' that gives Nothing, the messages gathered so far are returned and
                            ' the remaining parameters are not examined.
                            gpQuery_Param = m_GPUtilities.UnpackGPValue(QueryParam)
                            ''''''''''''''''''''''''''''''''''''''''''''check the type of Geodatabase Def or File Geo
                            Dim inTableDef As IDETable = m_GPUtilities.DecodeDETable(gpQuery_Param)
                            If inTableDef Is Nothing Then
                                Return MsgRes
                            End If

                            Dim inFC As IDEFeatureClass = inTableDef

                            Dim fieldsEdit As IFieldsEdit = inTableDef.Fields
                            Dim dClone As IClone = fieldsEdit
                            'just in case we are using a 3.1 geodatabase clone the fields
                            Dim inFieldsEdit As IFieldsEdit = dClone.Clone

                            Dim pField As IFields = Nothing
                            ' Three workspace kinds are handled. The first builds fields with
                            ' BuildFields; the other two pass a version check and then use
                            ' BuildGeodatabaseFields. Any other kind gets an error on the output
                            ' parameter and ends the loop.
                            If QName = App.ResourceLoader.GetString(62093) Then
                                pField = App.FieldHelper.BuildFields(inFieldsEdit, Nothing)
                            ElseIf QName = App.ResourceLoader.GetString(66182) Or QName = App.ResourceLoader.GetString(62112) Then

                                Dim m_Type As Boolean = True
                                ' CheckGdbVersion reports through the ByRef m_Type. When it
                                ' returns True with m_Type False, the output message becomes an
                                ' error and validation stops.
                                If App.FieldHelper.CheckGdbVersion(pMessages, m_Type) Then

                                    If m_Type = False Then
                                        MsgRes.ReplaceError(i, 2, Param.DisplayName & App.ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pField = App.FieldHelper.BuildGeodatabaseFields(inFieldsEdit)
                            Else
                                'some default field type 
                                'check the query standard

                                MsgRes.ReplaceError(i, 2, Param.DisplayName & App.ResourceLoader.GetString(155366))
                                Exit For
                            End If


                            ' If the builder returned Nothing, the cloned input fields are kept as
                            ' they are.
                            If Not pField Is Nothing Then
                                inFieldsEdit = pField
                            End If

                            ''Field
                            NewFieldParam = paramvalues.Element(2)
                            gpValue = m_GPUtilities.UnpackGPValue(NewFieldParam)
                            FieldName = gpValue.GetAsText()
                            ' FindField gives -1 when the name is absent. For example, if
                            ' parameter 2 names a field found at index 4, pos is 4 and HasZ
                            ' becomes True; if parameter 3 is empty, posConnector is -1 and HasM
                            ' becomes False.
                            Dim pos As Integer = inFieldsEdit.FindField(FieldName)

                            'Field
                            NewFieldParam = paramvalues.Element(3)
                            gpValue = m_GPUtilities.UnpackGPValue(NewFieldParam)
                            Dim FieldNameConnector As String = gpValue.GetAsText()
                            Dim posConnector As Integer = inFieldsEdit.FindField(FieldNameConnector)

                            Dim re As IClone = m_ParamValue
                            ' The output value is cloned, so the definition packed below is a new
                            ' object and m_ParamValue is not changed.
                            Dim newFeature As IGPValue = CType(re.Clone, IGPValue)

                            'copy the gp value
                            Dim pFeatureClass As IDEFeatureClass = newFeature
                            ' The shape is always point, whatever the input definition said.
                            pFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                            If Not pos = -1 Then
                                pFeatureClass.HasZ = True
                            Else
                                pFeatureClass.HasZ = False

                            End If
                            If Not posConnector = -1 Then
                                pFeatureClass.HasM = True
                            Else
                                pFeatureClass.HasM = False

                            End If


                            ' The clone receives the rebuilt fields and is packed back into
                            ' pValueTable, the output's own element of paramvalues, so the caller
                            ' sees the updated definition.
                            inTableDef = pFeatureClass
                            inTableDef.Fields = inFieldsEdit
                            newFeature = inTableDef
                            m_GPUtilities.PackGPValue(newFeature, pValueTable)

                        End If
                    ElseIf i = 2 Then

                    ElseIf i = 3 Then

                    End If
                End If
            Next
            Return MsgRes
        Catch Ex As Exception
            ' On any exception, one error wrapping Err.Description between two resource strings is
            ' appended, and messages already gathered are kept.
            MsgRes.AddError(2, App.ResourceLoader.GetString(153516) & Err.Description & App.ResourceLoader.GetString(153523))
            Return MsgRes
        End Try
    End Function

    ''' <summary>
    ''' Reads the parameters by the same indices ParameterInfo uses and decodes the input layer. It
    ''' then checks whether the output exists against the overwrite setting, resolves the two field
    ''' names and runs both license checks. Only after that does it delete any old output, build the
    ''' new class and report status.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim inputFC As IFeatureClass = Nothing
        ' Records whether the status display has been opened, so the Catch block closes it only in
        ' that case.
        Dim bProgressOpen As Boolean = False
        Try
            ' A local array holds the run-time values; the cached parameter definitions stay.
            Dim gpParams As IArray = paramvalues
            Dim Param As IGPParameter = gpParams.Element(0)
            m_ParamValue = Param.Value


            ' Values may arrive wrapped as GP variables; unpacking yields the underlying value
            ' before it is decoded or read as text.
            If TypeOf m_ParamValue Is IGPVariable Then
                m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)

            End If

            Dim QueryFlt As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills inputFC and QueryFlt through their arguments.
            m_GPUtilities.DecodeFeatureLayer(m_ParamValue, inputFC, QueryFlt)
            Param = gpParams.Element(1)
            m_ParamValue = Param.Value
            If TypeOf m_ParamValue Is IGPVariable Then
                m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)

            End If
            Dim ePath = m_ParamValue.GetAsText()

            Dim pEnvMgr As IGeoProcessorSettings
            pEnvMgr = envMgr
            Dim eTempFC1 As IFeatureClass

            Dim pOutVal As IGPValue = Nothing
            ' With overwrite on, an existing output is only remembered here and deleted later,
            ' after the license checks; with overwrite off, an error is added and nothing is
            ' changed.
            If m_GPUtilities.Exists(m_ParamValue) Then
                If pEnvMgr.OverwriteOutput = True Then
                    pOutVal = m_ParamValue
                Else
                    message.AddError(2, ePath & App.ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            ' Get the input parameter info.
            Dim eParam As IGPParameter = gpParams.Element(2)
            m_ParamValue = eParam.Value
            If TypeOf m_ParamValue Is IGPVariable Then m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)
            Dim Unique_ID_Field_Identifier = m_ParamValue.GetAsText()
            ' A -1 index means the name is not in the input class; the name is then passed on
            ' unchanged.
            Dim Unique_ID_Field_IdentifierIndx = inputFC.FindField(Unique_ID_Field_Identifier)
            Dim m_Field As IField
            '13Nov2012 Run error solve none shape field selection
            If Unique_ID_Field_IdentifierIndx <> -1 Then
                m_Field = inputFC.Fields.Field(Unique_ID_Field_IdentifierIndx)
                ' A geometry field picked here is replaced by a fixed resource string instead of
                ' the shape field's name.
                If m_Field.Type = esriFieldType.esriFieldTypeGeometry Then
                    Unique_ID_Field_Identifier = App.ResourceLoader.GetString(84061)
                End If
            End If

            eParam = gpParams.Element(3)
            m_ParamValue = eParam.Value

            If TypeOf m_ParamValue Is IGPVariable Then m_ParamValue = m_GPUtilities.UnpackGPValue(m_ParamValue)
            Dim Unique_ID_Field_Connector = m_ParamValue.GetAsText()
            ' Same handling as the first field, applied to parameter 3.
            Dim Unique_ID_Field_ConnectorIndx = inputFC.FindField(Unique_ID_Field_Connector)

            '13Nov2012 Run error solve none shape field selection
            If Unique_ID_Field_ConnectorIndx <> -1 Then
                m_Field = inputFC.Fields.Field(Unique_ID_Field_ConnectorIndx)
                If m_Field.Type = esriFieldType.esriFieldTypeGeometry Then
                    Unique_ID_Field_Connector = App.ResourceLoader.GetString(84061)
                End If
            End If
            '-------------------------------------------------------------------------------


            If Not (2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) = 10) Then
                ' Reached when the offset sum differs from 10; a license message is shown and the
                ' tool stops without adding a GP message or touching any existing output.
                Dim RetString As Boolean = App.NativeMethods.ShowLicenseMessage(App.ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Second license gate; like the first, it exits before the Delete below, so a failed
            ' check leaves an existing output in place.
            If Not App.KeyTable.ValidateKey(App.KeyTable.GetKey()) Then
                App.NativeMethods.ShowLicenseMessage(App.ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Set only when the output existed and overwrite was allowed; a warning is logged
            ' before the old output is removed.
            If pOutVal IsNot Nothing Then
                message.AddWarning(ePath & App.ResourceLoader.GetString(153542))
                m_GPUtilities.Delete(pOutVal)
            End If


            Dim pMessage As String = App.ResourceLoader.GetString(155425)
            Dim Dname As String = Me.DisplayName
            ' The status display is opened before the build, and bProgressOpen is set immediately
            ' after so an exception can close it.
            Dim QErr As String = App.ResourceLoader.GetString(155480) : App.DialogHelper.ReportStatus(QErr, Dname, True)
            bProgressOpen = True
            ' The builder returns Nothing on failure; the error is then assembled from resource
            ' text, the display name and pMessage.
            Dim pFClass = App.FeatureClassBuilder2.CreatePointToPointZ(inputFC, ePath, Unique_ID_Field_Identifier, Unique_ID_Field_Connector)
            If pFClass Is Nothing Then
                message.AddError(2, App.ResourceLoader.GetString(153836) & Dname & pMessage)
                ' On failure, status is reported and then closed (False) before exiting, so the
                ' display is not left open.
                QErr = App.ResourceLoader.GetString(54021) : App.DialogHelper.ReportStatus(QErr, Dname, True)
                QErr = App.ResourceLoader.GetString(54036) : App.DialogHelper.ReportStatus(QErr, "", False)
                Exit Sub
            Else
                QErr = App.ResourceLoader.GetString(54127) : App.DialogHelper.ReportStatus(QErr, Dname, True)
            End If

            ' The success path closes the status display as well, so each path closes it once.
            QErr = App.ResourceLoader.GetString(54036) : App.DialogHelper.ReportStatus(QErr, "", False)
            Return


        Catch Ex As Exception
            ' Errors carry Err.Description; the status display is closed only if it was opened
            ' before the failure.
            message.AddError(2, App.ResourceLoader.GetString(162370) & Err.Description)
            If bProgressOpen Then App.DialogHelper.ReportStatus(App.ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
