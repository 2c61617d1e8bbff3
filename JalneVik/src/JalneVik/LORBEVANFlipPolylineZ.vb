' Defines a geoprocessing tool that builds a new feature class from an input polyline layer by
' calling FeatureClassBuilder.FlipFuncZ. ParameterInfo declares three parameters, and their order
' (input layer, output feature class, Flip By choice) fixes the indices that Validate and Execute
' read. Validate caches those definitions in m_parameters, checks the input, and derives an output
' schema that it packs back into the output parameter before any run. Execute unwraps each value,
' handles an existing output according to the overwrite setting, passes two gating checks, then
' calls FlipFuncZ while a status dialog is shown. Both methods use the one m_GPUtilities instance.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App
Namespace JalneVik
Public Class LORBEVANFlipPolylineZ
    Implements IGPFunction
    Implements IGPToolBackground
    ''' <summary>
    ''' Scratch holder that Execute reuses for each parameter value in turn (input, then output,
    ''' then Flip By), so after a run it holds the Flip By value.
    ''' </summary>
    Dim m_DETemplate As IGPValue
    ''' <summary>
    ''' Parameter definitions that the first Validate call fills and later calls reuse. Positions 0,
    ''' 1 and 2 line up with the elements of the paramvalues array that is passed in.
    ''' </summary>
    Dim m_parameters As IArray
    Dim m_GPUtilities As GPUtilities = New GPUtilities

#Region "IGPToolBackground Members"

    ''' <summary>
    ''' The getter asks NativeMethods on every read, and the setter stores nothing, so an assigned
    ''' value has no effect on later reads.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

#End Region

#Region "IGPFunction Members"

    Private ReadOnly Property _DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(52782)
        End Get
    End Property

    Private ReadOnly Property _FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.GetToolName(144), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private Function _GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private ReadOnly Property _HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1520
        End Get
    End Property

    Private ReadOnly Property _HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get


            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property _IGPFunction_MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(187299)
        End Get
    End Property

    Private ReadOnly Property _Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(7591)
        End Get
    End Property

    'This is where you specify whether this GP should show up in ArcToolbox.
    Private Function _IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property _DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property _ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A fresh array is built on every read. If any step throws, the property returns
            ' Nothing instead of a partial list.
            Try

                Dim ParameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim param As IGPParameterEdit = New GPParameter
                Dim InputFCDomain As IGPFeatureClassDomain
                InputFCDomain = New GPFeatureClassDomain
                ' Restricting the domain to polyline geometry means the dialog offers only
                ' polyline layers for parameter 0.
                InputFCDomain.AddType(esriGeometryType.esriGeometryPolyline)
                'Parameter 0
                param.DataType = New GPFeatureLayerType
                param.Domain = InputFCDomain
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.GetString(153949)
                param.Name = ResourceLoader.GetString(153976)
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ParameterArray.Add(param)

                'Output Feature Class
                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ResourceLoader.GetString(154003)
                param.Enabled = True
                param.Name = ResourceLoader.GetString(154044)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ParameterArray.Add(param)

                'Flip By
                param = New GPParameter
                param.DataType = New GPStringType
                param.Value = New GPString
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceLoader.GetString(187344)
                param.Enabled = True
                param.Name = ResourceLoader.GetString(187377)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim FlipByDom As IGPCodedValueDomain
                FlipByDom = New GPCodedValueDomain
                ' Each code uses the same resource string for its value and its display name. That
                ' is why Execute can compare the text it reads back directly against these two
                ' strings.
                FlipByDom.AddStringCode(ResourceLoader.GetString(59934), ResourceLoader.GetString(59934))
                FlipByDom.AddStringCode(ResourceLoader.GetString(59955), ResourceLoader.GetString(59955))
                param.Domain = FlipByDom
                ParameterArray.Add(param)


                Return ParameterArray

            Catch ex As Exception

                Return Nothing
            End Try
        End Get
    End Property

    'remember it is editing underneath so you don't get the normal values that you might expect, but those that the current tool value equals
    Private Function _Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' This empty message set is returned if the code throws before InternalValidate replaces
        ' it.
        Dim msgs As IGPMessages = New GPMessages
        Try
            NativeMethods.EnsureInitialized()

            ' Built once and cached. Execute reads the run's values array from a local array, so
            ' Validate calls after a run still index the definitions.
            If (m_parameters Is Nothing) Then
                m_parameters = _ParameterInfo
            End If

            'Get basic validation error now
            msgs = m_GPUtilities.InternalValidate(m_parameters, paramvalues, updateValues, True, envMgr)

            Dim count As Integer = m_parameters.Count
            For i As Integer = 0 To count - 1

                Dim param As IGPParameter = m_parameters.Element(i)
                Dim value As IGPParameter = paramvalues.Element(i)
                Dim gpValue As IGPValue = m_GPUtilities.UnpackGPValue(value)
                Dim eMsg As IGPMessage = msgs.GetMessage(i)

                ' An empty value gets no checks beyond the basic validation, so an unfilled
                ' parameter produces no custom error here.
                If (gpValue.IsEmpty = False) Then

                    If i = 0 Then ' input fc
                        Dim partsString As String = gpValue.GetAsText

                        If partsString.Contains(ResourceLoader.GetString(53818)) Then
                            partsString = PathNormalizer.RemoveSingleQuotes(partsString)
                        End If

                        Dim pFeatureClass As IFeatureClass = Nothing
                        ' An input that exists is opened and must be a polyline class. An input
                        ' that does not exist yet but is a dataset type, such as derived data in a
                        ' model, can only be checked for HasZ. Any other input gets an extra error
                        ' appended with AddError.
                        If m_GPUtilities.Exists(gpValue) Then
                            m_GPUtilities.DecodeFeatureLayer(gpValue, pFeatureClass, Nothing)
                            If Not NativeMethods.IsPolylineFeatureClass(pFeatureClass) Then
                                msgs.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(187396))
                                ' Exit Try leaves the loop, so later parameters are not checked
                                ' and no output schema is derived on this pass.
                                Exit Try
                            End If
                        Else
                            If m_GPUtilities.IsDatasetType(gpValue) Then
                                Dim pDEFClass As IDEFeatureClass
                                pDEFClass = gpValue
                                If Not pDEFClass.HasZ Then
                                    msgs.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(187445))
                                    Exit Try
                                End If
                            Else
                                msgs.AddError(2, param.Name & ResourceLoader.GetString(161110))
                            End If
                        End If
                    End If

                    If i = 1 Then ' output fc
                        Dim partsString As String = gpValue.GetAsText
                        If partsString.Contains(ResourceLoader.GetString(53818)) Then
                            partsString = PathNormalizer.RemoveSingleQuotes(partsString)
                        End If

                        ' An empty name from FixFileGeodatabaseName skips schema derivation
                        ' entirely, and the output parameter is left as it was.
                        Dim TableName As String = FieldHelper.FixFileGeodatabaseName(partsString)
                        If TableName <> String.Empty Then
                            Dim pInputFCParam As IGPParameter
                            pInputFCParam = paramvalues.Element(0)
                            Dim pInputFCGP As IGPValue = m_GPUtilities.UnpackGPValue(pInputFCParam)

                            ' The input is decoded again from paramvalues, not from the value
                            ' being checked. When the input cannot be described as a table,
                            ' validation stops here without adding an error.
                            Dim pInputFCDETable As IDETable = m_GPUtilities.DecodeDETable(pInputFCGP)
                            If pInputFCDETable Is Nothing Then
                                Exit Try
                            Else
                                Dim pDEFClass As IDEFeatureClass = pInputFCDETable
                                Dim pInputFieldsEdit As IFieldsEdit = pInputFCDETable.Fields
                                ' The output schema is built on a clone of the input's fields, so
                                ' the field edits below are made on the copy and not on the
                                ' input's own field set.
                                Dim m_ICLONE As IClone = pInputFieldsEdit
                                Dim FieldsClone As IFieldsEdit = m_ICLONE.Clone
                                Dim FinalFields As IFields = Nothing
                                ' The output name decides the schema. One name strips all fields,
                                ' two names keep the fields plus a parts field after an existence
                                ' check, and any other name is rejected with an error.
                                Select Case TableName
                                    Case ResourceLoader.GetString(62093)
                                        FinalFields = FieldHelper.RemoveAllFields(CType(FieldsClone, IFields), Nothing)
                                    Case ResourceLoader.GetString(66182), ResourceLoader.GetString(62112)
                                        Dim Exists As Boolean = True
                                        ' An error is raised only when FeatureClassExists returns
                                        ' True and leaves Exists set to False. If the call returns
                                        ' False, the code falls through and adds the parts field
                                        ' anyway.
                                        If FieldHelper.FeatureClassExists(partsString, Exists) Then
                                            If Not Exists Then
                                                msgs.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(155214))
                                                Exit Try
                                            End If
                                        End If
                                        FinalFields = FieldHelper.AddPartsField(CType(FieldsClone, IFields))
                                    Case Else
                                        msgs.ReplaceError(i, 2, param.DisplayName & ResourceLoader.GetString(155366))
                                        Exit Try
                                End Select
                                ' RemoveAllFields or AddPartsField may return Nothing, and in that
                                ' case the unmodified clone is kept.
                                If Not FinalFields Is Nothing Then
                                    FieldsClone = FinalFields
                                End If
                                Dim fieldIndex As Long = 0
                                ' FindField returns -1 when the field is absent, so each extra
                                ' field is added only once. For example, when a repeated Validate
                                ' sees the integer field already at index 5, nothing is added.
                                fieldIndex = FieldsClone.FindField(ResourceLoader.GetString(64580))
                                If fieldIndex = -1 Then
                                    Dim finalfield As IFieldEdit
                                    finalfield = New Field
                                    finalfield.Name = ResourceLoader.GetString(64580)
                                    finalfield.Type = esriFieldType.esriFieldTypeInteger
                                    FieldsClone.AddField(finalfield)
                                End If
                                fieldIndex = FieldsClone.FindField(ResourceLoader.GetString(104897))
                                If fieldIndex = -1 Then
                                    Dim finalfield As IFieldEdit = New Field
                                    finalfield.Name = ResourceLoader.GetString(104897)
                                    finalfield.Type = esriFieldType.esriFieldTypeString
                                    FieldsClone.AddField(finalfield)
                                End If
                                Dim Iclone2 As IClone
                                Iclone2 = gpValue
                                ' The output value is cloned and edited as a feature class
                                ' description, then packed back into the output parameter's
                                ' element of paramvalues. This is how the derived schema reaches
                                ' the dialog or a model.
                                Dim GPOutput As IGPValue = Iclone2.Clone
                                Dim pOutputDEFClass As IDEFeatureClass = GPOutput
                                ' The shape type is copied from the input description so the
                                ' output's geometry kind matches the input.
                                pOutputDEFClass.ShapeType = pDEFClass.ShapeType
                                ' The derived output schema takes its Z and M flags from the
                                ' input, so tools downstream in a model see the same geometry
                                ' kind at validation time.
                                pOutputDEFClass.HasZ = pDEFClass.HasZ
                                pOutputDEFClass.HasM = pDEFClass.HasM
                                pInputFCDETable = pOutputDEFClass
                                pInputFCDETable.Fields = FieldsClone
                                GPOutput = pInputFCDETable
                                m_GPUtilities.PackGPValue(GPOutput, value)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception in the checks becomes one appended error that wraps Err.Description,
            ' and the messages gathered so far are still returned.
            msgs.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
        End Try
        Return msgs
    End Function

    Private Sub _Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFC As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try
            ' This local array shadows the cached field, so Execute reads values only from the
            ' array for this run.
            Dim m_parameters As IArray = paramvalues
            Dim MainInputFC As IGPParameter = m_parameters.Element(0)
            m_DETemplate = MainInputFC.Value
            If TypeOf m_DETemplate Is IGPVariable Then
                '// If the parameter was been wrapped, it needs to be unwrapped first.
                m_DETemplate = m_GPUtilities.UnpackGPValue(m_DETemplate)
            End If
            ' DecodeFeatureLayer fills pInputFC, which is the class handed to FlipFuncZ later.
            m_GPUtilities.DecodeFeatureLayer(m_DETemplate, pInputFC, Nothing)

            'Output
            MainInputFC = m_parameters.Element(1)
            m_DETemplate = MainInputFC.Value
            If TypeOf m_DETemplate Is IGPVariable Then
                '// If the parameter was been wrapped, it needs to be unwrapped first.

                m_DETemplate = m_GPUtilities.UnpackGPValue(m_DETemplate)
            End If
            ' The output's text serves both as the prefix of messages and as the path passed to
            ' FlipFuncZ.
            Dim outFC As String = m_DETemplate.GetAsText


            Dim GPEnvMGR As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when overwrite is on. The deletion happens after
            ' the licence checks and before FlipFuncZ runs, so the old output is already gone if
            ' the flip returns Nothing.
            Dim pOutVal As IGPValue = Nothing
            ' When the output already exists and overwrite is off, the run stops with an error
            ' before the Flip By value is read.
            If (m_GPUtilities.Exists(m_DETemplate) = True) Then

                If GPEnvMGR.OverwriteOutput = True Then
                    pOutVal = m_DETemplate
                Else
                    message.AddError(2, outFC & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'Flip By
            MainInputFC = m_parameters.Element(2)
            m_DETemplate = MainInputFC.Value
            If TypeOf m_DETemplate Is IGPVariable Then
                '// If the parameter was been wrapped, it needs to be unwrapped first.

                m_DETemplate = m_GPUtilities.UnpackGPValue(m_DETemplate)
            End If
            Dim Flip As String = m_DETemplate.GetAsText
            Dim IsNotStartPoint As Boolean
            ' Matching the first code gives True and the second gives False. Any other text also
            ' gives True; for example, an unmatched value behaves like the first code.
            If Flip = ResourceLoader.GetString(59934) Then
                IsNotStartPoint = True
            ElseIf Flip = ResourceLoader.GetString(59955) Then
                IsNotStartPoint = False
            Else : IsNotStartPoint = True
            End If
            ' When this sum of table entries is not 10, the tool shows a message and returns. No
            ' geoprocessing error is added, and an existing output is not deleted.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Dim mex As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' The extension check works the same way. On failure it shows the same message and
            ' returns before anything is deleted.
            If Not KeyTable.KeepGoing(KeyTable.CheckForExtension()) Then
                Dim mex As Boolean = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only after both gates pass, and it is announced as a warning first.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outFC & ResourceLoader.GetString(153542))
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim aliasName As String = ResourceLoader.GetString(155425)
            Dim GPToolName As String = _DisplayName
            ' The status dialog opens here. bProgressOpen is set right after, so the Catch block
            ' knows whether the dialog must be closed.
            Dim YesNo As Boolean = DialogHelper.ShowToolStatus(ResourceLoader.GetString(155480), GPToolName, True)
            bProgressOpen = True
            Dim pOutput As IFeatureClass

            ' FlipFuncZ receives the decoded input class, the output path text and the Flip By
            ' flag. A result of Nothing counts as failure.
            pOutput = FeatureClassBuilder.FlipFuncZ(pInputFC, outFC, IsNotStartPoint)
            ' On failure an error naming the tool is added, and the two status calls update the
            ' dialog and then close it.
            If pOutput Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & GPToolName & aliasName)
                DialogHelper.ShowToolStatus(ResourceLoader.GetString(54021), GPToolName, True)
                DialogHelper.ShowToolStatus(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                ' On success the two status calls update the dialog and then close it. Their
                ' Boolean results are not checked.
                Dim UpdateCatalog As Boolean = DialogHelper.ShowToolStatus(ResourceLoader.GetString(54127), GPToolName, True)
                Dim UpdateCatalog2 As Boolean = DialogHelper.ShowToolStatus(ResourceLoader.GetString(54036), "", False)
            End If

        Catch ex As Exception
            ' Any exception becomes an error that carries Err.Description. The dialog is closed
            ' only if it was opened before the exception.
            message.AddError(2, ResourceLoader.GetString(161151) & Err.Description)
            If bProgressOpen Then DialogHelper.ShowToolStatus(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

#End Region

End Class
End Namespace
