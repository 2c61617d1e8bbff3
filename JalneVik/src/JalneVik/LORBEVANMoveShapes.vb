' Defines an ArcGIS geoprocessing tool that writes the shapes of an input feature layer to a new
' output feature class while moving them. The move uses one of three inputs: four X/Y/Z/M offsets,
' an X/Y offset pair, or an optional point layer. ParameterInfo builds nine parameters in a fixed
' order, and Validate and Execute both read them by position, so that order must stay the same in
' all three. Validate derives the output schema from the input fields plus an integer CVAL field
' and packs it into the output parameter. Execute reads the values, picks a move method, checks
' the output, a lookup-table sum and a key, then calls BufferBuilder.ShapeMove while a progress
' dialog is shown.
Imports System.Xml
Imports System.ComponentModel

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing

Imports App

Namespace JalneVik
''' <summary>
''' Serves as both the tool definition (IGPFunction) and its background-processing flag
''' (IGPToolBackground). The framework calls ParameterInfo, Validate and Execute on it.
''' </summary>
Public Class LORBEVANMoveShapes
    Implements IGPFunction
    Implements IGPToolBackground

#Region "System"

    ''' <summary>
    ''' Scratch slot that is overwritten for each parameter read in Validate and Execute. After a
    ''' loop it holds the last value read, not the input layer.
    ''' </summary>
    Private m_inputFeatureLayer As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call, so ParameterInfo is built only once
    ''' for validation.
    ''' </summary>
    Private m_parameterInfo As IArray
    ''' <summary>
    ''' The single GPUtilities instance used for every unpack, decode, pack, exists and delete call
    ''' in this class.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass

#End Region

#Region "IGPTool Members"
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' Taken from NativeMethods on every read. The setter stores nothing, so an assignment
            ' does not change what later reads return.
            Return NativeMethods.IsBackgroundProcessingEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return LocalizeStrings.LORBEVANMoveShapes_DisplayName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim GUID As Integer = 128
            Return NameFactory.GetET_DisplayName(GUID)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1087
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Resolves the help file relative to the folder of the running application, not the
            ' current directory.
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "LORBEVANMoveShapes`ETWorld.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return LocalizeStrings.LORBEVANMoveShapes_Name
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.CheckEsriLicense.
        Return KeyTable.CheckEsriLicense()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the parameters makes this property return Nothing
            ' instead of a partial array.
            Try

                ' The order of the Add calls fixes the indices: 0 input layer, 1 output class, 2
                ' to 5 X/Y/Z/M offsets, 6 point move layer, 7 to 8 X/Y pair. Execute and Validate
                ' depend on these indices.
                Dim parameterArr As IArray = New ArrayClass

                'INPUT FEATURES
                Dim inputFeaturesParameter As IGPParameterEdit3 = New GPParameter
                With inputFeaturesParameter
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LocalizeStrings.LORBEVANMoveShapes_inputFeaturesParameter_DisplayName
                    .Name = LocalizeStrings.LORBEVANMoveShapes_inputFeaturesParameter_Name
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArr.Add(inputFeaturesParameter)

                'OUTPUT LAYER
                Dim outputLayer As IGPParameterEdit3 = New GPParameter
                With outputLayer
                    ' The output is a data element (DEFeatureClass), so Validate can describe its
                    ' fields and shape type before the class exists.
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = LocalizeStrings.LORBEVANMoveShapes_outputFeaturesParameter_DisplayName
                    .Name = LocalizeStrings.LORBEVANMoveShapes_outputFeaturesParameter_Name

                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArr.Add(outputLayer)

                ' Indices 2 to 5 are optional doubles. Execute uses them only when all four hold
                ' numeric text.
                Dim inputXoffset As IGPParameterEdit3 = New GPParameter
                With inputXoffset
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LocalizeStrings.LORBEVANBuffer_ETdifX_DisplayName
                    .Enabled = True
                    .Name = LocalizeStrings.LORBEVANBuffer_ETdifX_Name

                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArr.Add(inputXoffset)


                Dim inputYoffset As IGPParameterEdit3 = New GPParameter
                With inputYoffset
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LocalizeStrings.LORBEVANBuffer_ETdifY_DisplayName
                    .Enabled = True
                    .Name = LocalizeStrings.LORBEVANBuffer_ETdifY_Name
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArr.Add(inputYoffset)


                Dim inputZoffset As IGPParameterEdit3 = New GPParameter
                With inputZoffset
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LocalizeStrings.LORBEVANBuffer_ETdifZ_DisplayName
                    .Enabled = True
                    .Name = LocalizeStrings.LORBEVANBuffer_ETdifZ_Name
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArr.Add(inputZoffset)

                Dim inputMoffset As IGPParameterEdit3 = New GPParameter
                With inputMoffset
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    ' Unlike the other parameters, the M offset uses literal display and name
                    ' strings instead of LocalizeStrings.
                    .DisplayName = "ΔM"
                    .Enabled = True
                    .Name = "M_offset"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArr.Add(inputMoffset)

                Dim inputMoveLayer As IGPParameterEdit3 = New GPParameter
                Dim QueryLayerDomain As IGPFeatureClassDomain


                ' The domain accepts only point geometry, so the dialog rejects line or polygon
                ' layers for the move layer.
                QueryLayerDomain = New GPFeatureClassDomain
                QueryLayerDomain.AddType(esriGeometryType.esriGeometryPoint)


                With inputMoveLayer
                    .DataType = New GPFeatureLayerType
                    .Domain = QueryLayerDomain
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LocalizeStrings.LORBEVANMoveShapes_inputMoveLayerParameter_DisplayName
                    .Name = LocalizeStrings.LORBEVANMoveShapes_inputMoveLayerParameter_Name
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArr.Add(inputMoveLayer)


                ' Indices 7 and 8 form the alternative X/Y offset pair. Execute falls back to them
                ' when the four-offset set is incomplete.
                Dim VoffsetX As IGPParameterEdit3 = New GPParameter
                With VoffsetX
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LocalizeStrings.LORBEVANMoveShapes_inputXoffset_DisplayName
                    .Enabled = True
                    .Name = LocalizeStrings.LORBEVANMoveShapes_inputXoffset_Name
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArr.Add(VoffsetX)

                Dim VoffsetY As IGPParameterEdit3 = New GPParameter
                With VoffsetY
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LocalizeStrings.LORBEVANMoveShapes_inputYoffset_DisplayName
                    .Enabled = True
                    .Name = LocalizeStrings.LORBEVANMoveShapes_inputYoffset_Name
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArr.Add(VoffsetY)

                ' Each call builds a fresh array, which is why Validate caches the first result in
                ' m_parameterInfo.
                Return parameterArr

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim returnMessages As IGPMessages = New GPMessages

        Try
            ' Hides the dockable window each time the tool is validated.
            NativeMethods.HideDockableWindow()

            ' Builds the parameter definitions lazily on the first validation and reuses them on
            ' later calls.
            If m_parameterInfo Is Nothing Then
                m_parameterInfo = ParameterInfo
            End If

            'Internal Validation
            returnMessages = m_gpUtilities.InternalValidate(m_parameterInfo, paramvalues, updateValues, True, envMgr)

            Dim i As Int32
            ' Walks the definitions and the supplied values side by side, so both arrays must have
            ' the same order and count.
            For i = 0 To m_parameterInfo.Count - 1
                Dim inputParam As IGPParameter = m_parameterInfo.Element(i)
                Dim actualParam As IGPParameter = paramvalues.Element(i)
                ' Unpacks each supplied value, resolving variables, into the shared scratch field.
                ' Empty values skip all checks below.
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(actualParam)
                Dim pMessage As IGPMessage = returnMessages.GetMessage(i)

                'insert featurelayer with geometry check
                If m_inputFeatureLayer.IsEmpty = False Then

                    If i = 0 Then
                        ' Only an existing input is decoded. The feature class obtained here is
                        ' local and is not used again in this method.
                        If m_gpUtilities.Exists(m_inputFeatureLayer) Then
                            Dim layerText As String = m_inputFeatureLayer.GetAsText()
                            If layerText.Contains("C:\") Then layerText = PathNormalizer.GetShortDataSourceName(layerText)
                            m_gpUtilities.DecodeFeatureLayer(m_inputFeatureLayer, inputFeatureClass, Nothing)
                        End If
                    ElseIf i = 1 Then
                        Dim layerText As String = m_inputFeatureLayer.GetAsText()
                        If layerText.Contains("C:\") Then layerText = PathNormalizer.GetShortDataSourceName(layerText)

                        ' The output path's three-character extension, lowercased, chooses the
                        ' field conversion. For example, "...\roads.shp" gives "shp". An empty
                        ' result skips the schema step entirely.
                        Dim outputExtension As String = LCase(FieldHelper.Extract3CharExtension(layerText))


                        If outputExtension <> String.Empty Then

                            ' Reads the input layer (index 0) again as a data element, because the
                            ' output schema is copied from its fields.
                            Dim pGPmove As IGPParameter = paramvalues.Element(0)
                            Dim pGPVar3 As IGPValue = m_gpUtilities.UnpackGPValue(pGPmove)
                            Dim pDEtable3 As IDETable = m_gpUtilities.DecodeDETable(pGPVar3)
                            ' If the input cannot be decoded as a table, the loop ends and the
                            ' messages gathered so far are returned.
                            If pDEtable3 Is Nothing Then Exit For
                            Dim pDEFClass3 As IDEFeatureClass = pDEtable3
                            Dim pFieldsEdit As IFieldsEdit = pDEtable3.Fields

                            ' Works on a clone of the input fields, so adapting them for the
                            ' output never changes the input's own schema.
                            Dim pClone As IClone = pFieldsEdit
                            Dim pNewFieldsEdit As IFieldsEdit = pClone.Clone
                            Dim pOutFields As IFields = Nothing
                            If outputExtension = "shp" Then
                                ' Shapefile outputs get their field list converted by the
                                ' shapefile template helper.
                                pOutFields = FieldHelper.Get_OutputFields_From_Template(pNewFieldsEdit, Nothing)

                            ElseIf (outputExtension = "mdb") Or (outputExtension = "gdb") Then
                                Dim converted As Boolean = True
                                ' For personal or file geodatabase outputs, a compatible database
                                ' whose conversion flag comes back False puts a domain error on
                                ' the output parameter and stops the loop.
                                If FieldHelper.IsDatabaseDomainCompatible(layerText, converted) Then
                                    If converted = False Then
                                        returnMessages.ReplaceError(i, 2, inputParam.DisplayName & LocalizeStrings.EDITCRAETEDOMAINERRORMSG)
                                        Exit For

                                    End If
                                End If

                                pOutFields = FieldHelper.Get_AccessTable_OutputFields_From_Template(pNewFieldsEdit)

                            Else
                                ' Any other extension marks the output parameter as invalid. The
                                ' schema is still built from the unconverted clone.
                                returnMessages.ReplaceError(i, 2, inputParam.DisplayName & " is an invalid input layer")
                            End If

                            ' The converted fields replace the clone only when a helper returned a
                            ' list; otherwise the plain clone is used.
                            If (Not pOutFields Is Nothing) Then pNewFieldsEdit = pOutFields

                            'now add one new field CVAL
                            Dim FieldIndex As Long = pNewFieldsEdit.FindField("CVAL")
                            ' CVAL is added as an integer field only when it is absent, so
                            ' re-validating never adds a second one.
                            If FieldIndex = -1 Then
                                Dim CVALField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                CVALField.Name = "CVAL"
                                CVALField.Type = esriFieldType.esriFieldTypeInteger
                                pNewFieldsEdit.AddField(CVALField)
                            End If
                            ' Clones the output value and gives it the input's shape type and the
                            ' prepared fields. Packing it back lets the dialog and models see the
                            ' output schema before Execute runs.
                            Dim pArcClone As IClone = m_inputFeatureLayer
                            Dim pDEFClass As IDEFeatureClass = pArcClone.Clone
                            pDEFClass.ShapeType = pDEFClass3.ShapeType
                            Dim pDETable As IDETable = pDEFClass
                            pDETable.Fields = pNewFieldsEdit
                            Dim pOutObject As IGPValue = pDETable
                            m_gpUtilities.PackGPValue(pOutObject, actualParam)

                        End If


                    ElseIf i = 2 Then

                    ElseIf i = 3 Then

                    ElseIf i = 4 Then

                    ElseIf i = 5 Then

                    ElseIf i = 6 Then

                    ElseIf i = 7 Then

                    ElseIf i = 8 Then

                    End If

                End If
            Next i

            ' Indices 2 to 8 get only the framework's internal validation.
            Return returnMessages

        Catch
            ' Any exception adds a single error with the runtime error text, and the messages are
            ' returned instead of rethrown.
            returnMessages.AddError(2, "An error occured " & Err.Description & ".")
            Return returnMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim dX As Double = 0
        Dim dY As Double = 0
        Dim dZ As Double = 0
        Dim dM As Double = 0
        Dim dVoffsetX As Double = 0
        Dim dVoffsetY As Double = 0
        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim bDialogShown As Boolean = False
        Try

            ' The local name hides the cached field, so Execute reads only the values passed in,
            ' not the stored definitions.
            Dim m_parameterInfo As IArray = paramvalues


            'INPUT FEATURES
            Dim pArg1 As IGPParameter = m_parameterInfo.Element(0)
            ' Each parameter is read the same way: take the value, unpack it if it is a model
            ' variable, then use it.
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If
            ' Decodes the input layer into the feature class that is later passed to ShapeMove.
            m_gpUtilities.DecodeFeatureLayer(m_inputFeatureLayer, inputFeatureClass, Nothing)

            'OUTPUT Layer
            pArg1 = m_parameterInfo.Element(1)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If

            ' The output path text and value are kept, because the scratch field is overwritten by
            ' the later parameters.
            Dim pLayerOutput As String = m_inputFeatureLayer.GetAsText
            Dim pOutputValue As IGPValue = m_inputFeatureLayer
            Dim gpSettings As IGeoProcessorSettings = envMgr

            ' An existing output is checked here, before the offsets are read, but it is deleted
            ' only after the offsets and key have been checked.
            Dim bDeleteOutput As Boolean = False
            ' An existing output fails the run at once unless the environment allows overwriting.
            If m_gpUtilities.Exists(m_inputFeatureLayer) = True Then
                If gpSettings.OverwriteOutput = True Then

                    bDeleteOutput = True
                Else
                    message.AddError(2, pLayerOutput & " already exists. ")
                    Return
                End If
            End If

            Dim bX As Boolean = False
            pArg1 = m_parameterInfo.Element(2)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If

            ' An offset counts as given only if its text is numeric. A blank or non-numeric entry
            ' leaves both the value 0 and its flag False.
            If IsNumeric(m_inputFeatureLayer.GetAsText) = True Then
                dX = CDbl(m_inputFeatureLayer.GetAsText)
                bX = True
            End If

            Dim bY As Boolean = False
            pArg1 = m_parameterInfo.Element(3)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If

            If IsNumeric(m_inputFeatureLayer.GetAsText) = True Then
                dY = CDbl(m_inputFeatureLayer.GetAsText)
                bY = True
            End If

            Dim bZ As Boolean = False
            pArg1 = m_parameterInfo.Element(4)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If

            If IsNumeric(m_inputFeatureLayer.GetAsText) = True Then
                dZ = CDbl(m_inputFeatureLayer.GetAsText)
                bZ = True
            End If

            Dim bM As Boolean = False
            pArg1 = m_parameterInfo.Element(5)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If

            If IsNumeric(m_inputFeatureLayer.GetAsText) = True Then
                dM = CDbl(m_inputFeatureLayer.GetAsText)
                bM = True
            End If

            Dim minput As IFeatureClass = Nothing
            pArg1 = m_parameterInfo.Element(6)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If
            ' The optional point layer is decoded only when non-empty. Otherwise minput stays
            ' Nothing, which selects the offset-based methods below.
            If m_inputFeatureLayer.IsEmpty = False Then m_gpUtilities.DecodeFeatureLayer(m_inputFeatureLayer, minput, Nothing)

            Dim bVoffsetX As Boolean = False
            pArg1 = m_parameterInfo.Element(7)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If

            If IsNumeric(m_inputFeatureLayer.GetAsText) = True Then
                dVoffsetX = CDbl(m_inputFeatureLayer.GetAsText)
                bVoffsetX = True
            End If


            Dim bVoffsetY As Boolean = False
            pArg1 = m_parameterInfo.Element(8)
            m_inputFeatureLayer = pArg1.Value
            'given variable, try to unpack'
            If TypeOf m_inputFeatureLayer Is IGPVariable Then
                m_inputFeatureLayer = m_gpUtilities.UnpackGPValue(m_inputFeatureLayer)
            End If

            If IsNumeric(m_inputFeatureLayer.GetAsText) = True Then
                dVoffsetY = CDbl(m_inputFeatureLayer.GetAsText)
                bVoffsetY = True
            End If


            Dim sMoveMethos As String = ""
            Dim dXMoveMethod As Double = 0
            Dim dYMoveMethod As Double = 0
            Dim dZMoveMethod As Double = 0
            Dim dMMoveMethod As Double = 0

            ' Without a point layer, the full X/Y/Z/M set wins. For example, X=10, Y=5, Z=0, M=0
            ' gives (10,5,0,0), but leaving Z blank fails that branch.
            If minput Is Nothing Then
                If bX = True And bY = True And bZ = True And bM = True Then

                    sMoveMethos = LocalizeStrings.LORBEVANMoveShapes_Msg2
                    dXMoveMethod = dX
                    dYMoveMethod = dY
                    dZMoveMethod = dZ
                    dMMoveMethod = dM

                ElseIf bVoffsetX = True And bVoffsetY = True Then

                    ' When the full set is incomplete, the X/Y pair is used and Z and M are forced
                    ' to 0. For example, pair values 3 and 4 give (3,4,0,0).
                    sMoveMethos = LocalizeStrings.LORBEVANMoveShapes_Msg3
                    dXMoveMethod = dVoffsetX
                    dYMoveMethod = dVoffsetY
                    dZMoveMethod = 0
                    dMMoveMethod = 0

                Else
                    ' With neither a complete offset set nor a complete pair, the run stops before
                    ' any output is deleted.
                    message.AddError(2, pLayerOutput & " Please give a input for Shape offset. ")
                    Return

                End If

            Else

                ' A point layer takes priority over any offsets typed in: all four offsets are
                ' passed as 0 and the layer drives the move.
                sMoveMethos = LocalizeStrings.LORBEVANMoveShapes_Msg4
                dXMoveMethod = 0
                dYMoveMethod = 0
                dZMoveMethod = 0
                dMMoveMethod = 0

            End If

            ' Stops the run with a DLL error dialog when these three LookupTables entries do not
            ' sum as expected. No geoprocessing message is added in that case.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim answer As Boolean = NativeMethods.ShowDllError("DllError")
                Return
            End If
            ' The same DLL error dialog ends the run when the key from KeyTable is not valid.
            If KeyTable.IsValidKey(KeyTable.GetKey()) = False Then

                Dim answer As Boolean = NativeMethods.ShowDllError("DllError")
                Return

            End If

            ' Because deletion happens here, an existing output is left untouched whenever an
            ' offset, key or table check stops the run above.
            If bDeleteOutput = True Then
                message.AddWarning(pLayerOutput & " already exists. Deleting...")
                m_gpUtilities.Delete(pOutputValue)
            End If

            Dim sClassText As String = " Geodatabase class"
            Dim sDisplayName As String = DisplayName
            DialogHelper.ShowProcessMessage("Processing", sDisplayName, True)
            ' Marks that the progress dialog is shown, so the Catch block knows it must send the
            ' closing MSG_5 call.
            bDialogShown = True

            'makeLayer
            inputFeatureClass = BufferBuilder.ShapeMove(inputFeatureClass, pLayerOutput, sMoveMethos, dXMoveMethod, dYMoveMethod, dZMoveMethod, dMMoveMethod, minput)


            ' ShapeMove returns the written feature class, and Nothing signals failure. The input
            ' class variable is reused to hold that result.
            If inputFeatureClass Is Nothing Then
                message.AddError(2, "Error on input shape " & sDisplayName & sClassText)
                DialogHelper.ShowProcessMessage(LocalizeStrings.MSG_2, sDisplayName, True)
                DialogHelper.ShowProcessMessage(LocalizeStrings.MSG_5, "", False)
                Return
            End If

            ' On success the dialog shows "Completed" before the MSG_5 call with False.
            DialogHelper.ShowProcessMessage("Completed", sDisplayName, True)
            DialogHelper.ShowProcessMessage(LocalizeStrings.MSG_5, "", False)

        Catch
            ' Any exception is reported as a geoprocessing error with the runtime error text. The
            ' dialog is closed only if it was opened.
            message.AddError(2, LocalizeStrings.LORBEVANBuffer_Msg3 & Err.Description)
            If bDialogShown = True Then DialogHelper.ShowProcessMessage(LocalizeStrings.MSG_5, "", False)
        End Try
    End Sub


#End Region

End Class
End Namespace
