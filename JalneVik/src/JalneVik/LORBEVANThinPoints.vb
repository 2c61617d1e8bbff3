' Exposes a geoprocessing tool with five parameters: a point feature layer, an output feature
' class, a double, an optional boolean and an optional numeric field of the input. It hands them
' to OutputBuilder.ThinPointsByPriority. ParameterInfo builds the parameter definitions. Validate
' rebuilds them on every call, runs the framework's internal validation, derives the output schema
' from the input's fields and rejects negative spacing. Execute reads the values by the same
' indexes, so both methods depend on the order in which ParameterInfo adds parameters. One shared
' GPUtilities instance unpacks variables and packs values in both methods.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the framework can ask
''' whether the tool may run in a background process.
''' </summary>
Public Class LORBEVANThinPoints
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground
#Region "Class Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Implementation of IGPFunction"

    ''' <summary>
    ''' Scratch value reused by Validate for each parameter in turn; Execute declares its own local
    ''' of the same name, so this field is not touched there.
    ''' </summary>
    Private gpValue As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions from ParameterInfo while Validate runs, but the caller's
    ''' values while Execute runs, so its contents depend on which method last assigned it.
    ''' </summary>
    Private paramvalues As IArray
    ''' <summary>
    ''' Shared GPUtilities used to unpack variables, test existence, decode data elements, delete
    ''' outputs and pack values back into parameters.
    ''' </summary>
    Private m_gp As GPUtilities = New GPUtilitiesClass

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The answer comes from NativeMethods; the setter below stores nothing.
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.ane(26699)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.GetFunctionName(72)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1133
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Built by appending a resource string to the running application's directory path.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.ane(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.ane(180863)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.ane(4437)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' KeyTable.ff decides licensing; the framework treats a False result as the tool being
        ' unavailable.
        Return KeyTable.ff()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' This UID receives the class ID that is later assigned as the control of the priority
            ' field parameter.
            Dim theUID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            ' Any failure while building the definitions returns Nothing instead of a partially
            ' filled array.
            Try
                'In
                theUID.Value = ResourceLoader.ane(152444)
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                ' Index 0: required input feature layer, limited to point geometry by the feature
                ' class domain.
                Dim pParamIn As IGPParameterEdit = New GPParameterClass
                Dim pInputDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                pInputDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                pParamIn.DataType = New GPFeatureLayerTypeClass
                pParamIn.Domain = pInputDomain
                pParamIn.Value = New GPFeatureLayerClass
                pParamIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamIn.DisplayName = ResourceLoader.ane(153949)
                pParamIn.Name = ResourceLoader.ane(153976)
                pParamIn.Enabled = True
                pParamIn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParamIn)

                ' Index 1: required output feature class; Validate rewrites its schema and Execute
                ' reads its path.
                Dim pOutPutWS As IGPParameterEdit = New GPParameterClass
                pOutPutWS.DataType = New DEFeatureClassTypeClass
                pOutPutWS.Value = New DEFeatureClassClass
                pOutPutWS.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutPutWS.DisplayName = ResourceLoader.ane(154003)
                pOutPutWS.Enabled = True
                pOutPutWS.Name = ResourceLoader.ane(154044)
                pOutPutWS.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pOutPutWS)

                'First
                pParamIn = New GPParameterClass
                ' Index 2: required double that Execute reads as the spacing value; Validate
                ' rejects values below zero.
                pParamIn.DataType = New GPDoubleTypeClass
                pParamIn.Value = New GPDoubleClass
                pParamIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamIn.DisplayName = ResourceLoader.ane(163646)
                pParamIn.Enabled = True
                pParamIn.Name = ResourceLoader.ane(163665)
                pParamIn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParamIn)

                'Second
                pParamIn = New GPParameterClass
                ' Index 3: optional boolean that Execute reads as the flag for using priority.
                pParamIn.DataType = New GPBooleanTypeClass
                pParamIn.Value = New GPBooleanClass
                pParamIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamIn.DisplayName = ResourceLoader.ane(180902)
                pParamIn.Enabled = True
                pParamIn.Name = ResourceLoader.ane(180991)
                pParamIn.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParamIn)

                'Thirdly
                pParamIn = New GPParameterClass

                ' Index 4: optional field parameter whose domain accepts only short integer,
                ' integer, single and double field types.
                pParamIn.DataType = New FieldTypeClass
                Dim pPriorityDom As IGPFieldDomain = New GPFieldDomainClass
                pPriorityDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pPriorityDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pPriorityDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pPriorityDom.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pParamIn.Domain = pPriorityDom
                pParamIn.Value = New FieldClass
                pParamIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamIn.DisplayName = ResourceLoader.ane(181008)
                pParamIn.Enabled = True
                ' The dependency uses the same resource key as the input parameter's Name, so the
                ' field choices come from the input layer's fields.
                pParamIn.AddDependency(ResourceLoader.ane(153976))
                pParamIn.Name = ResourceLoader.ane(181031)
                pParamIn.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamIn.ControlCLSID = theUID
                pArray.Add(pParamIn)

                Return pArray
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim returnMessage As IGPMessages
        Dim paramcount As Integer
        Dim message As IGPMessage

        returnMessage = New GPMessagesClass
        Try
            Dim pGP As GPUtilities = New GPUtilitiesClass
            Dim pGPParam As IGPParameter
            Dim ValuePara As IGPParameter

            NativeMethods.hu()
            ' The definitions are rebuilt on every call, so no state from an earlier validation is
            ' carried over in Me.paramvalues.
            Me.paramvalues = ParameterInfo
            ' Framework validation produces one message per parameter. The checks below replace
            ' those messages by index, so this call must come first.
            returnMessage = pGP.InternalValidate(Me.paramvalues, paramvalues, updateValues, True, envMgr)
            For paramcount = 0 To Me.paramvalues.Count - 1
                pGPParam = Me.paramvalues.Element(paramcount)
                ValuePara = paramvalues.Element(paramcount)
                gpValue = m_gp.UnpackGPValue(ValuePara)
                message = returnMessage.GetMessage(paramcount)
                ' Empty parameters get no checks beyond the internal validation.
                If gpValue.IsEmpty() = False Then
                    If paramcount = 0 Then

                        If m_gp.Exists(gpValue) = True Then
                            Dim pInputPath As String
                            pInputPath = gpValue.GetAsText
                            If pInputPath.Contains(ResourceLoader.ane(53818)) Then
                                pInputPath = PathNormalizer.Normalize(pInputPath)
                            End If
                        End If

                    ElseIf paramcount = 1 Then
                        Dim TestPath As String
                        TestPath = gpValue.GetAsText
                        If TestPath.Contains(ResourceLoader.ane(53818)) Then
                            TestPath = PathNormalizer.Normalize(TestPath)
                        End If
                        ' If the output path yields an empty workspace type, schema preparation is
                        ' skipped entirely.
                        Dim TestWspace As String = FieldHelper.GetWorkspaceType(TestPath)
                        If TestWspace <> String.Empty Then
                            Dim pParamIn As IGPParameter
                            pParamIn = paramvalues.Element(0)
                            Dim pInput As IGPValue
                            pInput = m_gp.UnpackGPValue(pParamIn)
                            Dim DE As IDETable
                            ' If the input cannot be decoded as a data element table, validation
                            ' returns here, and the remaining parameters keep only their internal
                            ' messages.
                            DE = m_gp.DecodeDETable(pInput)
                            If DE Is Nothing Then
                                Return returnMessage
                            End If
                            Dim inDEFeatureClass As IDEFeatureClass
                            inDEFeatureClass = DE
                            Dim EditFields As IFieldsEdit
                            Dim modifyfiedls As IFieldsEdit
                            Dim newfields As IFields
                            EditFields = DE.Fields
                            ' The fields are cloned so that converting them for the target
                            ' workspace leaves the input layer's schema unchanged.
                            modifyfiedls = CType(EditFields, IClone).Clone

                            newfields = Nothing
                            ' One resource-named workspace type gets shapefile field conversion.
                            ' Two others need CheckOutputWorkspace to confirm a geodatabase. Any
                            ' other type is reported as an error on the output parameter.
                            If TestWspace = ResourceLoader.ane(62093) Then
                                newfields = FieldHelper.ToShapefileFields(modifyfiedls, Nothing)
                            ElseIf TestWspace = ResourceLoader.ane(66182) Or TestWspace = ResourceLoader.ane(62112) Then
                                Dim isGDB As Boolean = True
                                ' When CheckOutputWorkspace returns False, newfields stays Nothing
                                ' and the cloned input fields are used unchanged.
                                If FieldHelper.CheckOutputWorkspace(TestPath, isGDB) = True Then
                                    If isGDB = False Then
                                        returnMessage.ReplaceError(paramcount, 2, pGPParam.DisplayName & ResourceLoader.ane(155214))
                                        Return returnMessage
                                    End If
                                    newfields = FieldHelper.ToGeodatabaseFields(modifyfiedls)
                                End If
                            Else
                                returnMessage.ReplaceError(paramcount, 2, pGPParam.DisplayName & ResourceLoader.ane(155366))
                                Return returnMessage
                            End If
                            If newfields Is Nothing = False Then
                                modifyfiedls = newfields
                            End If
                            Dim count1 As Long
                            ' FindField returns -1 when the name is absent. In that case an
                            ' integer field named by this resource key is appended, so the schema
                            ' shown before execution includes it.
                            count1 = modifyfiedls.FindField(ResourceLoader.ane(106540))
                            If count1 = -1 Then
                                Dim newfield As IFieldEdit
                                newfield = New FieldClass
                                newfield.Name = ResourceLoader.ane(106540)
                                newfield.Type = esriFieldType.esriFieldTypeInteger
                                modifyfiedls.AddField(newfield)
                            End If
                            Dim NewValue1 As IGPValue
                            ' The output value is cloned rather than edited in place. It is given
                            ' the input's shape type and the prepared fields, then packed back
                            ' into the output parameter so the dialog or model shows the derived
                            ' schema.
                            NewValue1 = CType(gpValue, IClone).Clone
                            Dim outDEFeatureClass As IDEFeatureClass
                            outDEFeatureClass = NewValue1

                            outDEFeatureClass.ShapeType = inDEFeatureClass.ShapeType
                            DE = outDEFeatureClass
                            DE.Fields = modifyfiedls
                            NewValue1 = DE
                            m_gp.PackGPValue(NewValue1, ValuePara)
                        End If

                    ElseIf paramcount = 2 Then 'minspacing
                        ' Zero is allowed. For example, 0 passes, while -1 replaces the index 2
                        ' message with an error. Text that CDbl cannot parse throws, and the Catch
                        ' below reports it.
                        If CDbl(gpValue.GetAsText) < 0 Then
                            returnMessage.ReplaceError(paramcount, 2, pGPParam.DisplayName & ResourceLoader.ane(153445))
                        End If
                    ElseIf paramcount = 3 Then
                        'using_priority field

                    End If
                End If
            Next
            Validate = returnMessage
        Catch
            ' A failure at any step, including a failed cast, adds a single error that wraps
            ' Err.Description to the messages already collected.
            returnMessage.AddError(2, ResourceLoader.ane(153516) & Err.Description & ResourceLoader.ane(153523))
            Validate = returnMessage
            Exit Function
        End Try
    End Function
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Records whether the status dialog has been opened, so the Catch closes it only when it
        ' is showing.
        Dim bStatusShown As Boolean = False
        Try
            Me.paramvalues = paramvalues

            Dim gpValue As IGPValue
            Dim ExportFeatureClass As IFeatureClass = Nothing


            Dim param As IGPParameter
            param = Me.paramvalues.Element(0)
            gpValue = param.Value
            ' A value may arrive as a model variable, so it is unpacked before use. The same
            ' pattern repeats for every parameter index below.
            If TypeOf gpValue Is IGPVariable Then
                gpValue = m_gp.UnpackGPValue(gpValue)
            End If
            ' The input layer is decoded into ExportFeatureClass, which is later passed unchanged
            ' to OutputBuilder.
            m_gp.DecodeFeatureLayer(gpValue, ExportFeatureClass, Nothing)

            param = Me.paramvalues.Element(1)
            gpValue = param.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = m_gp.UnpackGPValue(gpValue)
            End If
            Dim OutPutPath As String = gpValue.GetAsText
            Dim tempEnvMgr As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when overwrite is enabled, once the checks below
            ' have passed, and a warning is logged. Otherwise the tool stops with an error before
            ' anything is written.
            Dim pOutVal As IGPValue = Nothing
            ' pOutVal stays Nothing when the output does not yet exist, which skips the delete
            ' step further down.
            If m_gp.Exists(gpValue) = True Then
                If tempEnvMgr.OverwriteOutput = True Then
                    pOutVal = gpValue
                Else
                    message.AddError(2, OutPutPath & ResourceLoader.ane(153605))
                    Exit Sub
                End If
            End If

            param = Me.paramvalues.Element(2)
            gpValue = param.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = m_gp.UnpackGPValue(gpValue)
            End If
            ' Spacing is parsed from the value's text; if parsing fails, the Catch turns it into
            ' an error message.
            Dim SpaceValue As Double = CDbl(gpValue.GetAsText)

            param = Me.paramvalues.Element(3)
            gpValue = param.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = m_gp.UnpackGPValue(gpValue)
            End If
            ' The optional boolean value is cast directly to IGPBoolean before its Value is read.
            Dim boolean_Value As IGPBoolean = gpValue

            Dim UsePriority As Boolean = boolean_Value.Value

            param = Me.paramvalues.Element(4)
            gpValue = param.Value
            If TypeOf gpValue Is IGPVariable Then
                gpValue = m_gp.UnpackGPValue(gpValue)
            End If

            ' An unset field parameter leaves the name empty when it is passed to OutputBuilder.
            Dim PriorityfieldName As String = String.Empty
            If Not gpValue.IsEmpty Then
                PriorityfieldName = gpValue.GetAsText
            End If
            ' Two internal checks must both pass before any existing output is deleted or anything
            ' is written. If either fails, NativeMethods.ht is called and Execute returns without
            ' touching the output.
            Dim num As Integer = 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)
            If Not num = 10 Then
                NativeMethods.ht(ResourceLoader.ane(148))
                Exit Sub
            End If

            If Not KeyTable.gb(KeyTable.fd()) Then
                NativeMethods.ht(ResourceLoader.ane(148))
                Exit Sub
            End If

            ' Deletion comes only after all inputs have been read and both checks have passed, so
            ' an earlier exit leaves an existing output intact.
            If pOutVal IsNot Nothing Then
                message.AddWarning(OutPutPath & ResourceLoader.ane(153542))
                m_gp.Delete(pOutVal)
            End If

            Dim funName As String = ResourceLoader.ane(155425)
            Dim toolName As String = Me.DisplayName
            ' The status dialog opened here is closed by the ShowMessage call with an empty title
            ' and False on each later exit: success, a Nothing result, or an exception.
            DialogHelper.ShowMessage(ResourceLoader.ane(155480), toolName, True)
            bStatusShown = True
            Dim ResultFeature As IFeatureClass
            ' All parameter values are passed in index order; a Nothing result counts as failure
            ' of the whole run.
            ResultFeature = OutputBuilder.ThinPointsByPriority(ExportFeatureClass, OutPutPath, SpaceValue, UsePriority, PriorityfieldName)

            If ResultFeature Is Nothing Then
                ' On failure, an error naming the tool is added first, then a status message is
                ' shown, and then the dialog is closed before returning.
                message.AddError(2, ResourceLoader.ane(153836) & toolName & funName)
                DialogHelper.ShowMessage(ResourceLoader.ane(54021), toolName, True)
                DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
                Exit Sub
            End If

            DialogHelper.ShowMessage(ResourceLoader.ane(54127), toolName, True)

            DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)

        Catch
            ' Any exception in Execute becomes one error message with Err.Description appended,
            ' and the status dialog is closed only if it was opened.
            message.AddError(2, ResourceLoader.ane(181054) & Err.Description)
            If bStatusShown Then DialogHelper.ShowMessage(ResourceLoader.ane(54036), "", False)
            Exit Sub
        End Try

    End Sub
#End Region

End Class
End Namespace
