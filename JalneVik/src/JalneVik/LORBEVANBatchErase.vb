' Defines a geoprocessing tool that collects a table of feature layers, a polygon layer, a
' workspace, an optional text value and an optional distance, and hands them to
' FeatureMerger.BatchErase. ParameterInfo defines the five parameters in a fixed order. Validate
' and Execute both read parameters by that position, so reordering one means changing all three.
' Validate caches the parameter definitions and checks each entered value by index. Execute
' unpacks every value, checks the extension license, then runs the batch call. m_pInputVar is
' scratch storage shared by both methods and is overwritten at each step.
Imports System.Text
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
''' <summary>
''' Implementing IGPFunction lets the geoprocessing framework query the tool's metadata and
''' parameters and call Validate and Execute; IGPToolBackground reports whether it may run in the
''' background.
''' </summary>
Public Class LORBEVANBatchErase
    Implements IGPFunction
    Implements IGPToolBackground

#Region "module_variables"
    'get input value
    Dim m_pInputVar As IGPValue
    ''' <summary>
    ''' Parameter definitions stay Nothing until the first Validate call fills them from
    ''' ParameterInfo. That getter builds a fresh array on every read, so caching keeps one set for
    ''' later calls.
    ''' </summary>
    Dim m_aryParam As IArray

    ''' <summary>
    ''' One GPUtilities instance per tool object serves both Validate and Execute for unpacking
    ''' variables, existence checks and decoding layers.
    ''' </summary>
    Dim m_pGPUtilities As GPUtilities
#End Region

    Public Sub New()
        m_pGPUtilities = New GPUtilities
    End Sub

#Region "IGPToolBackground implementation"
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' The setter below ignores assignments, so this call is the only source of the value.
            Return NativeMethods.DCParametersChecked()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#End Region

#Region "IGPFunction implementation"
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3650)
        End Get
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(21052)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource text is appended to the application directory with no separator
            ' inserted between them.
            Return My.Application.Info.DirectoryPath + ResourceLoader.GetString(127195)
        End Get
    End Property


    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(175901)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return (1006)
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.GetMyFullName(51), IName)
        End Get
    End Property

    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' This control CLSID is assigned only to the first parameter, the layer table; the
            ' other parameters use default controls.
            Dim as_ControlCLSID As UID = New UIDClass
            Try
                as_ControlCLSID.Value = ResourceLoader.GetString(158667)

                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pValueTableType As IGPValueTableType = New GPValueTableType
                Dim pCellLayerType As IGPDataType = New GPFeatureLayerType
                ' The value table has a single column of feature layers with a width of 100.
                pValueTableType.AddDataType(pCellLayerType, ResourceLoader.GetString(160145), 100, Nothing)

                'CATEGORY INPUT
                Dim par1 As IGPParameterEdit = New GPParameter
                par1.DataType = pValueTableType
                ' An empty value table of the same column type is the default, so the dialog
                ' starts with no rows.
                Dim pVT As IGPValueTable = New GPValueTable
                pVT.AddDataType(pCellLayerType)
                par1.Value = pVT
                par1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                par1.DisplayName = ResourceLoader.GetString(153949)
                par1.Enabled = True
                par1.Name = ResourceLoader.GetString(153976)
                par1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                par1.ControlCLSID = as_ControlCLSID
                parameterArray.Add(par1)

                par1 = New GPParameter
                Dim DomainPolygon As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Limiting the domain to polygons means only polygon feature layers pass framework
                ' validation for parameter 1.
                DomainPolygon.AddType(esriGeometryType.esriGeometryPolygon)
                par1.DataType = New GPFeatureLayerType
                par1.Domain = DomainPolygon
                par1.Value = New GPFeatureLayer
                par1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                par1.DisplayName = ResourceLoader.GetString(175940)
                par1.Enabled = True
                par1.Name = ResourceLoader.GetString(175967)
                par1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(par1)

                par1 = New GPParameter
                par1.DataType = New DEWorkspaceType
                par1.Value = New DEWorkspace
                par1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                par1.DisplayName = ResourceLoader.GetString(160156)
                par1.Enabled = True
                par1.Name = ResourceLoader.GetString(160189)
                par1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(par1)

                par1 = New GPParameter
                par1.DataType = New GPStringType
                par1.Value = New GPString
                par1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                par1.DisplayName = ResourceLoader.GetString(160216)
                par1.Enabled = True
                par1.Name = ResourceLoader.GetString(160229)
                ' Optional text parameter; Execute reads it with GetAsText and passes it on as the
                ' prefix even when it is empty.
                par1.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(par1)

                par1 = New GPParameter
                par1.DataType = New GPDoubleType
                par1.Value = New GPDouble
                par1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                par1.DisplayName = ResourceLoader.GetString(175764)
                par1.Enabled = True
                par1.Name = ResourceLoader.GetString(175795)
                ' Optional distance parameter; when its text is not numeric, Execute computes a
                ' default instead.
                par1.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(par1)

                Return parameterArray

            Catch ex As Exception
                ' Any failure while building the definitions returns Nothing rather than a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Dim pEditValue As IGPParameter
        Dim pGPParameter As IGPParameter
        Dim pMessage As IGPMessage
        Try
            NativeMethods.InitializeExtension()

            If (m_aryParam Is Nothing) Then
                m_aryParam = ParameterInfo
            End If

            ' InternalValidate returns one message per parameter in definition order, so
            ' GetMessage(m) inside the loop belongs to parameter m.
            pMessages = m_pGPUtilities.InternalValidate(m_aryParam, paramvalues, updateValues, True, envMgr)
            Dim m As Integer

            For m = 0 To m_aryParam.Count - 1
                pGPParameter = m_aryParam.Element(m)
                pEditValue = paramvalues.Element(m)
                m_pInputVar = m_pGPUtilities.UnpackGPValue(pEditValue)
                pMessage = pMessages.GetMessage(m)
                ' Empty values skip the per-index checks, so an unset optional parameter never
                ' reaches the numeric test in case 4.
                If Not m_pInputVar.IsEmpty Then
                    Select Case m
                        Case 0
                        Case 1
                            If m_pGPUtilities.Exists(m_pInputVar) Then
                                Dim str_fileName As String
                                str_fileName = m_pInputVar.GetAsText()

                                If str_fileName.Contains(ResourceLoader.GetString(53818)) Then
                                    str_fileName = PathNormalizer.GetDirFromFilePath(str_fileName)
                                End If

                            End If
                        Case 2

                            Dim str_Workspace As String = m_pInputVar.GetAsText()

                            If str_Workspace.Contains(ResourceLoader.GetString(53818)) Then
                                str_Workspace = PathNormalizer.GetDirFromFilePath(str_Workspace)
                            End If

                            ' When the workspace message carries error code 725, a method whose
                            ' name comes from resources is invoked late-bound on the messages
                            ' collection.
                            If pMessage.ErrorCode = 725 Then
                                CallByName(pMessages.Messages, ResourceLoader.GetString(175994), CallType.Method)
                            End If

                        Case 3

                        Case 4
                            ' For example, -0.5 replaces parameter 4's message with an error built
                            ' from its display name. Text that CDbl cannot convert throws instead
                            ' and ends up in the catch below as a single error.
                            If CDbl(m_pInputVar.GetAsText()) < 0 Then
                                pMessages.ReplaceError(m, 2, pGPParameter.DisplayName & ResourceLoader.GetString(153445))
                            End If


                    End Select
                End If
            Next m
            Return pMessages
        Catch Exception As System.Exception
            ' Any exception raised during validation is reported as one error, and the messages
            ' gathered so far are still returned.
            pMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pMessages
        End Try
    End Function
#End Region

    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInFeatureLayerLimits As IFeatureClass = Nothing
        Dim pCalculationOutputFeatureClass As IFeatureClass = Nothing
        Try
            ' Validate builds m_aryParam from ParameterInfo only while the field is Nothing. A local
            ' m_aryParam holds the run's values here, so the field keeps the parameter definitions.
            Dim m_aryParam As IArray = paramvalues 'input parameters -  array from dialog class, byref 

            ' Element 0 is the layer table; its value may arrive wrapped in a variable and is
            ' unpacked before the cast below.
            Dim selectGPParam As IGPParameter = m_aryParam.Element(0)

            m_pInputVar = selectGPParam.Value
            If TypeOf m_pInputVar Is IGPVariable Then
                m_pInputVar = m_pGPUtilities.UnpackGPValue(m_pInputVar)
            End If

            ' The cast assumes parameter 0 holds a value table, as ParameterInfo defines it.
            Dim pGPValueTable As IGPValueTable = CType(m_pInputVar, IGPValueTable)

            Dim GPvalue_layer As IGPValue
            ' A VB array declared with bound RecordCount has RecordCount + 1 slots. With 3 rows,
            ' indices 0 to 3 exist and index 3 stays Nothing.
            Dim pInputFC(pGPValueTable.RecordCount) As IFeatureClass
            Dim recordCount As Integer
            For recordCount = 0 To pGPValueTable.RecordCount - 1
                GPvalue_layer = pGPValueTable.GetValue(recordCount, 0)
                ' Rows whose layer is empty or does not exist leave their slot as Nothing, so the
                ' array passed to BatchErase can contain gaps.
                If Not GPvalue_layer.IsEmpty Then
                    If (m_pGPUtilities.Exists(GPvalue_layer)) Then
                        m_pGPUtilities.DecodeFeatureLayer(GPvalue_layer, pInFeatureLayerLimits, Nothing)
                        ' Each slot gets the class just decoded into the shared
                        ' pInFeatureLayerLimits variable, keeping row order.
                        pInputFC(recordCount) = pInFeatureLayerLimits
                    End If
                End If
            Next recordCount

            selectGPParam = m_aryParam.Element(1)

            m_pInputVar = selectGPParam.Value
            If (TypeOf m_pInputVar Is IGPVariable) Then
                m_pInputVar = m_pGPUtilities.UnpackGPValue(m_pInputVar)
            End If
            ' The polygon layer from parameter 1 is decoded once and used both as an input to
            ' BatchErase and as the basis for the default distance.
            m_pGPUtilities.DecodeFeatureLayer(m_pInputVar, pCalculationOutputFeatureClass, Nothing)

            selectGPParam = m_aryParam.Element(2)
            m_pInputVar = selectGPParam.Value
            If (TypeOf m_pInputVar Is IGPVariable) Then
                m_pInputVar = m_pGPUtilities.UnpackGPValue(m_pInputVar)
            End If
            Dim str_Connection As String = m_pInputVar.GetAsText()

            selectGPParam = m_aryParam.Element(3)
            m_pInputVar = selectGPParam.Value
            If (TypeOf m_pInputVar Is IGPVariable) Then
                m_pInputVar = m_pGPUtilities.UnpackGPValue(m_pInputVar)
            End If
            Dim str_Prefix As String = m_pInputVar.GetAsText()

            selectGPParam = m_aryParam.Element(4)
            m_pInputVar = selectGPParam.Value
            If (TypeOf m_pInputVar Is IGPVariable) Then
                m_pInputVar = m_pGPUtilities.UnpackGPValue(m_pInputVar)
            End If
            Dim double_BufferValue As Double
            ' Text such as "12.5" becomes 12.5. Empty or non-numeric text falls back to the value
            ' SetDefaultMiss computes from the polygon feature class.
            If IsNumeric(m_pInputVar.GetAsText()) Then
                double_BufferValue = CDbl(m_pInputVar.GetAsText())
            Else
                double_BufferValue = NativeMethods.SetDefaultMiss(pCalculationOutputFeatureClass)
            End If

            'Check license
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Dim strMessage As String
                strMessage = ResourceLoader.GetString(148)
                Call NativeMethods.HandleUnInitializedExtension(strMessage)
                Exit Sub
            End If

            'Check out any necessary licenses
            If Not KeyTable.CheckOutExtension(KeyTable.GetExtensionCode()) Then
                Dim strMessage As String
                strMessage = ResourceLoader.GetString(148)
                Call NativeMethods.HandleUnInitializedExtension(strMessage)
                Exit Sub
            End If


            Dim str_Msg As String
            str_Msg = String.Empty

            Dim ok As Boolean

            ' A second path is derived from the workspace connection text, and both are passed to
            ' the batch call.
            Dim path As String = FieldHelper.GetNewWSPath(str_Connection)

            ' The layer array goes through as built, including any Nothing slots from skipped
            ' rows.
            ok = FeatureMerger.BatchErase(pInputFC, pCalculationOutputFeatureClass, str_Connection, double_BufferValue, str_Prefix, path, ResourceLoader.GetString(56406), False, Nothing)

            ' A False result is reported as a tool error instead of raising an exception.
            If Not ok Then
                message.AddError(2, ResourceLoader.GetString(176005) & str_Msg)
                Exit Sub
            End If
        Catch ex As Exception
            ' Exceptions from any step above, including the value table cast and layer decoding,
            ' are reported as one error using Err.Description.
            message.AddError(2, ResourceLoader.GetString(176082) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
