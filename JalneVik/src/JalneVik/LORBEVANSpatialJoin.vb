' Implements a geoprocessing tool that spatially joins a target feature layer with a join feature
' layer and writes the result to a new feature class. ParameterInfo declares six parameters in a
' fixed order: target layer, join layer, output feature class, join type, a boolean flag and a
' search radius. Validate and Execute both read these by index, so reordering the array breaks
' both. Validate checks the two inputs' spatial references and derives the output schema so later
' tools can see it before a run. Execute unpacks the same values, handles an existing output,
' passes two license gates, and only then hands the work to BufferBuilder.GenerateJoinedLayer.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

Namespace JalneVik
''' <summary>
''' Serves as both a geoprocessing function and a tool that may run in the background. The instance
''' keeps a cached parameter array and a scratch value between calls.
''' </summary>
Public Class LORBEVANSpatialJoin
    Implements IGPFunction
    Implements IGPToolBackground

#Region "Class fields"
    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value, shared by Validate and
    ''' Execute. Each step overwrites it, so its contents mean something only within the step that
    ''' set it.
    ''' </summary>
    Dim v_tmpValue As IGPValue
    ''' <summary>
    ''' Lazily filled copy of ParameterInfo, used only by Validate. Execute declares a local with
    ''' the same name that points at paramvalues, so this field is not used there.
    ''' </summary>
    Dim pParameterArray As IArray
    ''' <summary>
    ''' Single utilities instance used for unpacking, existence checks, decoding, packing and
    ''' deleting values.
    ''' </summary>
    Dim v_pGPUtilities As GPUtilities = New GPUtilities

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' Background availability is asked of NativeMethods on every read rather than being
            ' stored.
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#End Region

#Region "Object Constructor routines"
    ' Empty constructor.
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(14061)
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Dim v_nameId As Integer = 20
            ' The name object comes from NameFactory, keyed by a fixed integer id.
            Return CType(NameFactory.CreateName(v_nameId), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Int32 Implements IGPFunction.HelpContext

        Get
            Return 1147
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile

        Get
            ' The resource string is appended to the application directory with no separator
            ' added, so that string must begin with its own path separator.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(156318)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2743)
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool with the framework's standard dialog instead of a
            ' custom one.
            Return Nothing
        End Get
    End Property
    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No parameter has a custom renderer.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing here is delegated to KeyTable. Execute also runs its own independent gates
        ' before doing any work.
        Return KeyTable.IsLicensed()
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Any exception while building the parameters returns Nothing. Validate then fails on
            ' pParameterArray.Count, ends in its catch block, and tries to build the array again
            ' on the next call.
            Try
                ' Create new parameter array
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array

                ' Create input workspace parameter
                Dim v_inputTable As IGPParameterEdit = New GPParameter

                ' Add parameter to array of parameters
                ' first parameter
                v_inputTable.DataType = New GPFeatureLayerType
                ' An empty typed value is assigned so Validate's IsEmpty test has something to
                ' check before the user picks a layer.
                v_inputTable.Value = New GPFeatureLayer

                v_inputTable.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                v_inputTable.DisplayName = ResourceLoader.GetString(153949)
                v_inputTable.Name = ResourceLoader.GetString(153976)
                v_inputTable.Enabled = True
                v_inputTable.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The order of the Add calls fixes the indexes used everywhere else: this one is
                ' 0, the target layer.
                parameterArray.Add(v_inputTable)

                ' join features
                v_inputTable = New GPParameter
                v_inputTable.DataType = New GPFeatureLayerType
                ' Index 1, the join layer. Validate compares its spatial reference with index 0's.
                v_inputTable.Value = New GPFeatureLayer

                v_inputTable.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                v_inputTable.DisplayName = ResourceLoader.GetString(156359)
                v_inputTable.Enabled = True
                v_inputTable.Name = ResourceLoader.GetString(156384)
                v_inputTable.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(v_inputTable)


                ' output feature class
                v_inputTable = New GPParameter
                v_inputTable.DataType = New DEFeatureClassType
                v_inputTable.Value = New DEFeatureClass

                ' Index 2, the output. Validate fills in its shape type and fields before any run.
                v_inputTable.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                v_inputTable.DisplayName = ResourceLoader.GetString(154003)
                v_inputTable.Name = ResourceLoader.GetString(154044)
                v_inputTable.Enabled = True
                v_inputTable.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(v_inputTable)

                ' join type
                v_inputTable = New GPParameter
                ' Index 3, the join type, restricted by the coded domain below.
                v_inputTable.DataType = New GPStringType
                v_inputTable.Value = New GPString
                v_inputTable.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                v_inputTable.DisplayName = ResourceLoader.GetString(156409)
                v_inputTable.Enabled = True
                v_inputTable.Name = ResourceLoader.GetString(156428)
                v_inputTable.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                Dim v_domainArray As IGPCodedValueDomain = New GPCodedValueDomain
                ' Each code uses the same string as both its name and its value. The text the user
                ' picks is therefore exactly what Execute passes to GenerateJoinedLayer.
                v_domainArray.AddStringCode(ResourceLoader.GetString(54924), ResourceLoader.GetString(54924))
                v_domainArray.AddStringCode(ResourceLoader.GetString(54939), ResourceLoader.GetString(54939))
                v_domainArray.AddStringCode(ResourceLoader.GetString(54960), ResourceLoader.GetString(54960))
                v_domainArray.AddStringCode(ResourceLoader.GetString(54977), ResourceLoader.GetString(54977))
                v_domainArray.AddStringCode(ResourceLoader.GetString(54990), ResourceLoader.GetString(54990))
                v_inputTable.Domain = CType(v_domainArray, IGPDomain)

                parameterArray.Add(v_inputTable)

                v_inputTable = New GPParameter
                ' Index 4, an optional boolean that Execute reads through IGPBoolean.Value.
                v_inputTable.DataType = New GPBooleanType
                v_inputTable.Value = New GPBoolean

                v_inputTable.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                v_inputTable.DisplayName = ResourceLoader.GetString(156447)
                v_inputTable.Enabled = True
                v_inputTable.Name = ResourceLoader.GetString(156581)
                v_inputTable.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(v_inputTable)

                v_inputTable = New GPParameter
                ' Index 5, the optional search radius. Validate rejects negative values, and
                ' Execute uses 0 for non-numeric text.
                v_inputTable.DataType = New GPDoubleType
                v_inputTable.Value = New GPDouble

                v_inputTable.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                v_inputTable.DisplayName = ResourceLoader.GetString(156150)
                v_inputTable.Enabled = True
                v_inputTable.Name = ResourceLoader.GetString(156183)
                v_inputTable.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(v_inputTable)

                Return parameterArray
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' First applies the framework's standard checks, then walks the parameters in index order to
    ''' add tool-specific errors. Because of that order, the target class decoded at index 0 is
    ''' already known when index 1 is checked. An Exit For inside the output branch skips every
    ''' later index, including the radius check.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pInputFC As IFeatureClass = Nothing
        Dim pMsgs As IGPMessages
        Dim pMsg As IGPMessage
        Dim tlFeatures As IFeatureClass = Nothing
        Dim iParam As Integer

        ' Create messages object to store error and information messages
        pMsgs = New GPMessages

        Try
            ' NativeMethods is initialized before its spatial reference comparison is used further
            ' down.
            NativeMethods.Initialize()
            Dim v_queryFilter As IQueryFilter

            ' Check if the parameters array has been initialized
            If (pParameterArray Is Nothing) Then
                ' ParameterInfo builds a new array on every call, so the first result is cached
                ' for later validations.
                pParameterArray = Me.ParameterInfo

            End If

            ' Check the input values
            pMsgs = v_pGPUtilities.InternalValidate(pParameterArray, paramvalues, updateValues, True, envMgr)

            ' Get parameter messages and then validate
            For iParam = 0 To pParameterArray.Count - 1
                ' Get parameters
                Dim pParameter As IGPParameter = CType(pParameterArray.Element(iParam), IGPParameter)
                ' paramvalues must have the same length and order as the declared parameters,
                ' because both are read with the same index.
                Dim userParameter As IGPParameter = CType(paramvalues.Element(iParam), IGPParameter)
                ' Get value and message objects 
                v_tmpValue = v_pGPUtilities.UnpackGPValue(userParameter)
                ' The message is fetched for the same index that ReplaceError later overwrites.
                pMsg = pMsgs.GetMessage(iParam)

                ' Empty values are skipped here, which leaves required-value errors to
                ' InternalValidate.
                If Not v_tmpValue.IsEmpty Then
                    ' Input table
                    If iParam = 0 Then
                        ' Only an existing dataset is decoded. Otherwise pInputFC stays Nothing
                        ' and the spatial reference check at index 1 is skipped.
                        If v_pGPUtilities.Exists(v_tmpValue) Then
                            Dim v_datasetPath As String = v_tmpValue.GetAsText
                            If v_datasetPath.Contains(ResourceLoader.GetString(53818)) Then
                                v_datasetPath = PathNormalizer.RemovePseudoFeatureLayer(v_datasetPath)
                            End If
                            ' get dataset
                            v_queryFilter = Nothing
                            ' DecodeFeatureLayer fills pInputFC by reference. The returned query
                            ' filter is not used.
                            v_pGPUtilities.DecodeFeatureLayer(v_tmpValue, pInputFC, v_queryFilter)

                        End If

                    ElseIf iParam = 1 Then

                        If v_pGPUtilities.Exists(v_tmpValue) Then

                            Dim v_datasetPath As String = v_tmpValue.GetAsText
                            If v_datasetPath.Contains(ResourceLoader.GetString(53818)) Then
                                v_datasetPath = PathNormalizer.RemovePseudoFeatureLayer(v_datasetPath)
                            End If
                            ' get dataset
                            v_queryFilter = Nothing
                            v_pGPUtilities.DecodeFeatureLayer(v_tmpValue, tlFeatures, v_queryFilter)

                            ' The comparison runs only when a target class was decoded at index 0.
                            ' For example, a target in one projected system and a join layer in
                            ' another put an error on the join parameter.
                            If Not (pInputFC Is Nothing) Then
                                Dim v_geodataset As IGeoDataset = CType(pInputFC, IGeoDataset)
                                Dim v_inputSR As ISpatialReference = v_geodataset.SpatialReference

                                v_geodataset = CType(tlFeatures, IGeoDataset)
                                Dim v_joinSR As ISpatialReference = v_geodataset.SpatialReference

                                If Not NativeMethods.AreEqualSpatialReference(v_inputSR, v_joinSR) Then
                                    pMsgs.ReplaceError(iParam, esriGPMessageType.esriGPMessageTypeError, ResourceLoader.GetString(153277))
                                End If
                            End If
                        End If


                    ElseIf iParam = 2 Then

                        'is an invalid name
                        Dim v_outputName As String = v_tmpValue.GetAsText
                        If v_outputName.Contains(ResourceLoader.GetString(53818)) Then
                            v_outputName = PathNormalizer.RemovePseudoFeatureLayer(v_outputName)
                        End If
                        ' The extracted file name decides which field mapping applies below. An
                        ' empty name skips building the schema entirely.
                        Dim v_fileName As String = FieldHelper.GetFileName(v_outputName)
                        If Not (v_fileName = String.Empty) Then
                            'First Input Featureclass
                            Dim v_tableParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim v_tableValue As IGPValue = v_pGPUtilities.UnpackGPValue(v_tableParam)

                            'Second Input Featureclass
                            Dim v_tableParam2 As IGPParameter = CType(paramvalues.Element(1), IGPParameter)
                            Dim v_tableValue2 As IGPValue = v_pGPUtilities.UnpackGPValue(v_tableParam2)

                            ' If the target cannot be read as a data element, the loop stops, so
                            ' the radius at index 5 is not checked on this pass.
                            Dim v_table As IDETable = v_pGPUtilities.DecodeDETable(v_tableValue)
                            If v_table Is Nothing Then
                                'is not a valid input table
                                Exit For
                            Else

                                ' The cast relies on index 0 being declared as a feature layer, so
                                ' its data element is a feature class.
                                Dim v_inputFC As IDEFeatureClass = CType(v_table, IDEFeatureClass)
                                'Join Featureclass
                                Dim v_tableJoin As IDETable = v_pGPUtilities.DecodeDETable(v_tableValue2)
                                If v_tableJoin Is Nothing Then
                                    'is not a valid join table
                                    Exit For
                                End If
                                Dim v_inputFields As IFields = v_tableJoin.Fields

                                ' get fields
                                Dim v_inputTableEdit As IFieldsEdit = CType(v_table.Fields, IFieldsEdit)
                                Dim v_cloneObjTbl As IClone = CType(v_inputTableEdit, IClone)

                                ' The field collection is cloned so that editing the output list
                                ' cannot change the target's own fields.
                                Dim v_outputTableFields As IFieldsEdit = CType(v_cloneObjTbl.Clone, IFieldsEdit)

                                ' Define the output fields
                                Dim v_candidateFields As IFields = Nothing

                                ' Three file name values are recognised. One uses GetFieldMap; the
                                ' other two first check the layer type and then use
                                ' GetFieldMapWithin. Any other value puts an error on the output
                                ' parameter, but validation continues with the unmapped cloned
                                ' fields.
                                If v_fileName = ResourceLoader.GetString(62093) Then
                                    v_candidateFields = FieldHelper.GetFieldMap(CType(v_outputTableFields, IFields), Nothing)
                                ElseIf (v_fileName = ResourceLoader.GetString(66182)) Or (v_fileName = ResourceLoader.GetString(62112)) Then
                                    Dim v_isValid As Boolean = True
                                    ' CheckLayerType returns whether a check applied, and
                                    ' v_isValid reports whether it passed. Only a check that
                                    ' applied and failed produces this error.
                                    If FieldHelper.CheckLayerType(v_outputName, v_isValid) Then
                                        If Not v_isValid Then
                                            pMsgs.ReplaceError(iParam, esriGPMessageType.esriGPMessageTypeError, pParameter.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If
                                    End If
                                    v_candidateFields = FieldHelper.GetFieldMapWithin(CType(v_outputTableFields, IFields))
                                Else
                                    pMsgs.ReplaceError(2, esriGPMessageType.esriGPMessageTypeError, pParameter.DisplayName & ResourceLoader.GetString(155366))
                                End If

                                ' When the mapping returns Nothing, the cloned target fields are
                                ' kept as they are.
                                If Not v_candidateFields Is Nothing Then
                                    v_outputTableFields = CType(v_candidateFields, IFieldsEdit)
                                End If

                                ' Define the join fields
                                If v_fileName = ResourceLoader.GetString(62093) Then
                                    v_candidateFields = FieldHelper.GetFieldMap(v_inputFields, Nothing)
                                ElseIf (v_fileName = ResourceLoader.GetString(66182)) Or (v_fileName = ResourceLoader.GetString(62112)) Then
                                    v_candidateFields = FieldHelper.GetFieldMapWithin(v_inputFields)
                                End If

                                If Not v_candidateFields Is Nothing Then
                                    v_inputFields = v_candidateFields
                                End If

                                Dim v_count As Integer = 0

                                ' Merges join fields into the output, skipping geometry, object ID
                                ' and any name already present. For example, with target fields
                                ' OBJECTID, Shape and NAME and join fields OBJECTID, Shape, NAME
                                ' and POP, only POP is added.
                                For v_count = 0 To v_inputFields.FieldCount - 1

                                    Dim v_field As IField = v_inputFields.Field(v_count)

                                    If (Not v_field.Type = esriFieldType.esriFieldTypeGeometry) Then
                                        If Not (v_field.Type = esriFieldType.esriFieldTypeOID) Then
                                            ' add only the fields that are not yet in the output
                                            If v_outputTableFields.FindField(v_field.Name) = -1 Then
                                                Dim v_clone As IClone = CType(v_field, IClone)
                                                ' Each added field is cloned so the output schema
                                                ' does not share field objects with the join table.
                                                v_outputTableFields.AddField(CType(v_clone.Clone, IField))
                                            End If
                                        End If
                                    End If
                                Next

                                'assign output
                                Dim v_clone3 As IClone = CType(v_tmpValue, IClone)
                                ' The user's output value is cloned so its path is kept while the
                                ' shape type and fields are set. It is then packed back into the
                                ' parameter, so the framework sees the derived schema.
                                Dim v_out_Value As IGPValue = CType(v_clone3.Clone, IGPValue)
                                Dim v_outFC As IDEFeatureClass = CType(v_out_Value, IDEFeatureClass)
                                ' The output geometry type follows the target layer, not the join
                                ' layer.
                                v_outFC.ShapeType = v_inputFC.ShapeType
                                Dim v_out_table As IDETable = CType(v_outFC, IDETable)
                                v_out_table.Fields = CType(v_outputTableFields, IFields)
                                v_out_Value = CType(v_out_table, IGPValue)

                                v_pGPUtilities.PackGPValue(v_out_Value, userParameter)

                            End If

                        End If
                    ElseIf iParam = 3 Then
                    ElseIf iParam = 4 Then
                    ElseIf iParam = 5 Then
                        ' For example, -5 is rejected while 0 passes. Text that CDbl cannot
                        ' convert throws and ends up in the generic error below.
                        If CDbl(v_tmpValue.GetAsText) < 0 Then
                            pMsgs.ReplaceError(iParam, esriGPMessageType.esriGPMessageTypeError, pParameter.DisplayName & ResourceLoader.GetString(153445))
                        End If

                    End If
                End If
            Next iParam

            Return pMsgs
        Catch ex As Exception
            ' Any failure during validation becomes one error on index 2, with Err.Description
            ' placed between two resource strings.
            pMsgs.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pMsgs
        End Try
    End Function

    ''' <summary>
    ''' Reads the six parameters by index, stops early if the output exists and overwrite is off,
    ''' passes the license gates, deletes any existing output, and then builds the joined feature
    ''' class. Problems are reported through message; nothing is thrown to the caller.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim v_Arcmap_Add_In As IGPBoolean
        Dim v_blAdd_In As Boolean
        Dim v_dSerach_Radius As Double
        Dim v_pInputFC As IFeatureClass = Nothing
        Dim v_pJoinFC As IFeatureClass = Nothing

        Try

            ' Set parameter array
            Dim pParameterArray As IArray = paramvalues

            Dim v_queryFilter As IQueryFilter

            ' Get target layer
            v_tmpValue = CType(pParameterArray.Element(0), IGPParameter).Value

            ' A value may arrive as a model variable, so it is unpacked to the underlying value
            ' before decoding.
            If TypeOf v_tmpValue Is IGPVariable Then v_tmpValue = v_pGPUtilities.UnpackGPValue(v_tmpValue)
            v_queryFilter = Nothing
            v_pGPUtilities.DecodeFeatureLayer(v_tmpValue, v_pInputFC, v_queryFilter)

            'get join featureclass
            v_tmpValue = CType(pParameterArray.Element(1), IGPParameter).Value

            If TypeOf v_tmpValue Is IGPVariable Then v_tmpValue = v_pGPUtilities.UnpackGPValue(v_tmpValue)
            v_queryFilter = Nothing
            v_pGPUtilities.DecodeFeatureLayer(v_tmpValue, v_pJoinFC, v_queryFilter)

            'get name for output featureClass
            v_tmpValue = CType(pParameterArray.Element(2), IGPParameter).Value
            If TypeOf v_tmpValue Is IGPVariable Then v_tmpValue = v_pGPUtilities.UnpackGPValue(v_tmpValue)
            ' This path text is passed to GenerateJoinedLayer and also used in the messages below.
            Dim v_Value_Request As String = v_tmpValue.GetAsText
            Dim v_envMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            'check if already exists
            Dim v_outValue As IGPValue = Nothing
            ' An existing output with overwrite turned off produces an error and ends the run
            ' before any license check or write.
            If v_pGPUtilities.Exists(v_tmpValue) Then
                'overwrite, once the checks below have passed
                If v_envMgr.OverwriteOutput Then
                    v_outValue = v_tmpValue
                Else
                    message.AddError(2, v_Value_Request & ResourceLoader.GetString(153605))
                    Return
                End If

            End If

            'join type option
            v_tmpValue = CType(pParameterArray.Element(3), IGPParameter).Value
            If TypeOf v_tmpValue Is IGPVariable Then v_tmpValue = v_pGPUtilities.UnpackGPValue(v_tmpValue)
            Dim v_stype As String = v_tmpValue.GetAsText

            v_tmpValue = CType(pParameterArray.Element(4), IGPParameter).Value
            If TypeOf v_tmpValue Is IGPVariable Then v_tmpValue = v_pGPUtilities.UnpackGPValue(v_tmpValue)
            v_Arcmap_Add_In = CType(v_tmpValue, IGPBoolean)
            ' The cast relies on index 4 being declared with a boolean type.
            v_blAdd_In = v_Arcmap_Add_In.Value

            v_tmpValue = CType(pParameterArray.Element(5), IGPParameter).Value
            If TypeOf v_tmpValue Is IGPVariable Then v_tmpValue = v_pGPUtilities.UnpackGPValue(v_tmpValue)

            ' A blank or non-numeric radius falls back to 0. For example, an optional radius left
            ' unset reaches GenerateJoinedLayer as 0.
            If IsNumeric(v_tmpValue.GetAsText) Then
                v_dSerach_Radius = CDbl(v_tmpValue.GetAsText)
            Else
                v_dSerach_Radius = 0
            End If


            'check license
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                ' When the table entries do not add up to the expected total, a license message is
                ' shown and the run ends. No output is written and no error is added to message.
                Dim v_sLicenseEx1 As Boolean = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Return
            End If

            ' The key check also returns early with the same message, so no output is written
            ' after either failure.
            If Not KeyTable.CheckKey(KeyTable.GetKey()) Then
                Dim v_sLicenseEx As Boolean = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Return
            End If

            If v_outValue IsNot Nothing Then
                message.AddWarning(v_Value_Request & ResourceLoader.GetString(153542))
                ' Deletion happens only after both license gates have passed, so a failed gate
                ' leaves the existing output intact.
                v_pGPUtilities.Delete(v_outValue)
            End If

            Dim v_stringDescription As String = String.Empty

            'featureClass
            Dim v_HexaKey As String = NativeMethods.GetKeyString()
            ' The target class, join class, output path, join type text, flag and radius are all
            ' handed to BufferBuilder. A result of Nothing is treated as failure.
            Dim v_outputFC As IFeatureClass = BufferBuilder.GenerateJoinedLayer(v_pInputFC, _
                                v_pJoinFC, v_Value_Request, v_stype, v_blAdd_In, v_dSerach_Radius, _
                                ResourceLoader.GetString(55048))

            If v_outputFC Is Nothing Then
                ' A failed build is reported as an error on index 2.
                message.AddError(2, ResourceLoader.GetString(156612) & v_stringDescription)
                Return
            End If

        Catch ex As Exception
            ' Any exception during the run is reported as one error that includes Err.Description.
            message.AddError(2, ResourceLoader.GetString(156277) & Err.Description)
        End Try
    End Sub

#End Region
End Class
End Namespace
