' Registers a geoprocessing tool that takes a feature layer, one of its fields and two optional
' yes/no flags, and passes them to FieldHelper.setIndexAttribute. ParameterInfo fixes five
' parameters by position, and Validate and Execute both read them by those same indexes, so the
' three must be reordered together. Validate caches the parameter list, checks that the chosen
' field exists on the input feature class, is not geometry and is at most 80 long, and copies the
' input into the derived output slot. Execute unpacks the values, opens a status display, runs the
' work and closes the status on every path that opened it.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.geodatabase
Imports ESRI.ArcGIS.geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App


Namespace JalneVik
Public Class LORBEVANAttributeIndex
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch slot that Validate and Execute overwrite with each unpacked parameter value in turn;
    ''' it holds no state that outlives a single step.
    ''' </summary>
    Private m_ParamValue As IGPValue
    ''' <summary>
    ''' Parameter definitions built once on the first Validate and reused afterwards; Execute does
    ''' not read this field.
    ''' </summary>
    Private m_Parameters As IArray
    ''' <summary>
    ''' A single utilities object per tool instance, used by Validate and Execute for unpacking,
    ''' decoding and packing values.
    ''' </summary>
    Private m_gpUtilities As IGPUtilities

#Region "Constructors"
    ''' <summary>
    ''' Creates the utilities helper here so it is ready before ParameterInfo, Validate or Execute
    ''' runs.
    ''' </summary>
    Public Sub New()
        m_gpUtilities = New GPUtilities
    End Sub

#End Region

#Region "IGPFunction Members"
    ''' <summary>
    ''' The setter discards the assigned value, so this property always reports whatever
    ''' NativeMethods.UseBackGroundGP returns.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.UseBackGroundGP()
        End Get
        Set(ByVal value As Boolean)
        End Set

    End Property
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.getJust(15766)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.Create(31)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1135
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.getJust(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.getJust(163997)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.getJust(2967)
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing gives no custom dialog class for the tool.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Always reports the tool as licensed; no check happens here.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return True
    End Function

    ''' <summary>
    ''' Builds a fresh array of five parameters on each read. Validate and Execute depend on this
    ''' order: 0 layer, 1 field, 2 and 3 flags, 4 output.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim pControlCLSID As UID = New UIDClass
            Try

                pControlCLSID.Value = ResourceLoader.getJust(152444)
                Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit3

                pParam = New GPParameter
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.getJust(153949)
                pParam.Name = ResourceLoader.getJust(153976)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam) 'Input Location

                pParam = New GPParameter
                pParam.DataType = New FieldType
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.getJust(164044)
                pParam.Enabled = True
                ' The dependency names parameter 0, so the field list offered here comes from the
                ' chosen input layer.
                pParam.AddDependency(ResourceLoader.getJust(153976))
                pParam.Name = ResourceLoader.getJust(164073)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pControlCLSID
                pParamArray.Add(pParam) 'Destination Field

                ' Optional flag read as a Boolean at index 2 in Execute.
                pParam = New GPParameter
                pParam.DataType = New GPBooleanType()
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.getJust(164102)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.getJust(75380)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam) 'overwrite Field

                ' Optional flag read as a Boolean at index 3 in Execute.
                pParam = New GPParameter
                pParam.DataType = New GPBooleanType()
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.getJust(96361)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.getJust(164115)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam) 'makeIt Unique

                pParam = New GPParameter
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ResourceLoader.getJust(154003)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.getJust(154044)
                ' A derived output is not entered by the user; Validate fills it from the input
                ' value.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                pParamArray.Add(pParam) 'Output Layer

                Return pParamArray
            Catch
                Return Nothing
            End Try

        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        '***
        '*** Validate tool parameters.
        '***

        Dim pFeatureClass As IFeatureClass = Nothing
        Dim i As Integer
        Dim outputMessages As IGPMessages = New GPMessages
        Dim msg As IGPMessage
        Dim sTableName As String = String.Empty

        Dim pGPParam As IGPParameter
        Dim pParam As IGPParameter
        Try
            Call NativeMethods.checkExtension()

            'set parameters for updateValidate
            If m_Parameters Is Nothing Then m_Parameters = IGPFunction_ParameterInfo
            ' Runs the framework's standard checks first. The loop below then replaces the message
            ' at index i only for the field parameter.
            outputMessages = m_gpUtilities.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)

            ' Iterations depend on each other: the feature class decoded at i = 0 is reused at i =
            ' 1. If the layer is empty or missing, pFeatureClass stays Nothing and the field check
            ' is skipped.
            For i = 0 To m_Parameters.Count - 1 'For each of the tool's parameters
                pGPParam = m_Parameters.Element(i)
                pParam = paramvalues.Element(i)

                m_ParamValue = m_gpUtilities.UnpackGPValue(pParam)

                msg = outputMessages.GetMessage(i)

                'Ignore messages about empty variables.
                If (Not m_ParamValue.IsEmpty) Then

                    ' Only a layer that exists is decoded. An empty or missing layer leaves
                    ' nothing for the field check below.
                    If i = 0 Then    'Input Layer
                        If m_gpUtilities.Exists(m_ParamValue) Then

                            Dim sTemp As String = m_ParamValue.GetAsText

                            If sTemp.Contains(ResourceLoader.getJust(53818)) Then

                                sTemp = PathNormalizer.Normalize(sTemp)

                            End If

                            'Test for valid Input Feature Class
                            Dim pQueryFilter As IQueryFilter = Nothing
                            m_gpUtilities.DecodeFeatureLayer(m_ParamValue, pFeatureClass, pQueryFilter)

                            ' Packs a clone instead of the parameter value itself into the output
                            ' slot.
                            Dim cloneValue As IClone = m_ParamValue
                            Dim gpValue As IGPValue = cloneValue.Clone

                            Dim pDETable As IDETable = m_gpUtilities.DecodeDETable(gpValue)

                            If Not pDETable Is Nothing Then

                                ' Index 4 is the derived output, so it ends up pointing at the
                                ' same data as the input layer.
                                Dim outParam As IGPParameter = paramvalues.Element(4)
                                m_gpUtilities.PackGPValue(gpValue, outParam)

                            End If
                        End If

                    ElseIf i = 1 Then
                        'Input Field

                        sTableName = m_ParamValue.GetAsText

                        ' Checks run in this order: the field must exist, then must not be
                        ' geometry, then must be no longer than 80. Only the first failing check
                        ' sets the error.
                        If Not pFeatureClass Is Nothing Then

                            Dim iFieldPos As Integer = pFeatureClass.Fields.FindField(sTableName)

                            ' FindField returns -1 when no field has that name, for example a
                            ' field name left over from an earlier layer.
                            If iFieldPos = -1 Then
                                outputMessages.ReplaceError(i, 2, ResourceLoader.getJust(55079))
                            Else
                                Dim pField As IField = pFeatureClass.Fields.Field(iFieldPos)


                                If pField.Type = esriFieldType.esriFieldTypeGeometry Then
                                    outputMessages.ReplaceError(i, 2, ResourceLoader.getJust(164134))
                                Else
                                    ' Example: a text field of length 100 gets the error; one of
                                    ' length 80 passes.
                                    If pField.Length > 80 Then
                                        outputMessages.ReplaceError(i, 2, ResourceLoader.getJust(164203))
                                    End If
                                End If
                            End If

                        End If

                    ElseIf i = 2 Then
                        'Input overwrite ... make nothing

                    ElseIf i = 3 Then
                        'Input makeUnique ... make nothing

                    ElseIf i = 4 Then
                        'Output Layer

                    End If

                End If
            Next i
            Return outputMessages
        Catch
            ' Any exception, including a failed cast or a Nothing parameter list, becomes a single
            ' error that carries Err.Description.
            outputMessages.AddError(2, ResourceLoader.getJust(153516) & Err.Description & ResourceLoader.getJust(153523))
            Return outputMessages
        End Try


    End Function

    ''' <summary>
    ''' Reads the four input parameters by position and unpacks variables into plain values. It then
    ''' calls the worker and reports the outcome in the status display and the message list.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim bStatusShown As Boolean = False

        Try
            Dim pQueryFilter As IQueryFilter = Nothing     ' No Query filter defined on input
            ' This local hides the field of the same name, so the array cached by Validate is
            ' neither read nor changed here.
            Dim m_Parameters As IArray = paramvalues

            Dim pParameter As IGPParameter = m_Parameters.Element(0)
            m_ParamValue = pParameter.Value

            ' Values bound to a model variable arrive wrapped and must be unpacked before
            ' decoding. Plain values are used as they are.
            If TypeOf m_ParamValue Is IGPVariable Then
                m_ParamValue = m_gpUtilities.UnpackGPValue(m_ParamValue)
            End If

            'The input value
            m_gpUtilities.DecodeFeatureLayer(m_ParamValue, pFeatureClass, pQueryFilter)

            pParameter = m_Parameters.Element(1)
            m_ParamValue = pParameter.Value

            If TypeOf m_ParamValue Is IGPVariable Then
                m_ParamValue = m_gpUtilities.UnpackGPValue(m_ParamValue)
            End If

            Dim sFieldName As String = m_ParamValue.GetAsText



            pParameter = m_Parameters.Element(2)


            m_ParamValue = pParameter.Value

            If TypeOf m_ParamValue Is IGPVariable Then
                m_ParamValue = m_gpUtilities.UnpackGPValue(m_ParamValue)
            End If

            ' The optional flags are cast straight to IGPBoolean. A value of another type throws,
            ' and the Catch below handles it.
            Dim pGPVal2 As IGPBoolean = m_ParamValue

            Dim bOverwriteFieldValues As Boolean = pGPVal2.Value

            pParameter = m_Parameters.Element(3)

            m_ParamValue = pParameter.Value

            If TypeOf m_ParamValue Is IGPVariable Then
                m_ParamValue = m_gpUtilities.UnpackGPValue(m_ParamValue)
            End If

            Dim pGPVal3 As IGPBoolean = m_ParamValue

            Dim bMakeUnique As Boolean = pGPVal3.Value

            ' When the weighted sum of these three table entries is not 10, the tool shows an
            ' error and returns before any status is opened or data is touched. It adds nothing to
            ' the message list.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) = 10 Then
                NativeMethods.ShowError(ResourceLoader.getJust(148))
                Return
            End If

            Dim sToolName As String = IGPFunction_DisplayName
            Dim sTitle As String = ResourceLoader.getJust(155425)
            Dim sProcess As String = ResourceLoader.getJust(155480)

            ' Status is marked as shown right after it opens, so the Catch knows whether it must
            ' close it.
            Call DialogHelper.setStatus(sProcess, sToolName, -1)
            bStatusShown = True

            ' All the work on the feature class happens in this call. A False result is reported
            ' as a tool error rather than raised as an exception.
            Dim Succeeded As Boolean = FieldHelper.setIndexAttribute(pFeatureClass, sFieldName, bOverwriteFieldValues, bMakeUnique)
            If Not Succeeded Then

                ' On failure, one status update is shown and then the status is closed with an
                ' empty text and 0, the same closing call used on success and in Catch.
                message.AddError(2, ResourceLoader.getJust(153836) & sToolName & sTitle)

                Call DialogHelper.setStatus(ResourceLoader.getJust(54021), sToolName, -1)

                Call DialogHelper.setStatus(ResourceLoader.getJust(54036), "", 0)
                Exit Sub


            End If


            ' On success, a final status update is shown and then the status is closed the same
            ' way.
            Call DialogHelper.setStatus(ResourceLoader.getJust(54127), sToolName, -1)

            Call DialogHelper.setStatus(ResourceLoader.getJust(54036), "", 0)


        Catch
            ' Exceptions from decoding, casting or indexing end up here as one error with
            ' Err.Description, and an opened status is closed.
            message.AddError(2, ResourceLoader.getJust(164320) & Err.Description)
            ' Closes the status only if it was opened, so an error during parameter decoding does
            ' not send a close without an open.
            If bStatusShown Then Call DialogHelper.setStatus(ResourceLoader.getJust(54036), "", 0)

        End Try

    End Sub
#End Region
End Class
End Namespace
