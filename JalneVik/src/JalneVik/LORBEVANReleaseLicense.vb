' Defines two geoprocessing tools that the ArcGIS framework drives through the IGPFunction
' contract: ParameterInfo declares the parameters, Validate checks the values the user enters, and
' Execute runs the tool. Each class caches its parameter definitions in a field on the first
' Validate call and holds a GPUtilities instance that it uses to unpack, decode and pack parameter
' values. The first tool accepts up to three optional layers and requires that at least one be
' supplied; its Execute only checks the extension license. The second tool takes an input layer,
' an optional join layer and an output feature class. Its Validate derives the output schema from
' the input, and its Execute runs the license checks, deletes any existing output and calls
' DuplicateRemover.RemoveDuplicates.
Option Explicit On
Imports System
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto

Imports System.Collections.Generic
Imports ESRI.ArcGIS.DataManagementTools
Imports App


Namespace JalneVik

#Region "LORBEVANReleaseLicense"
''' <summary>
''' Tool with three optional inputs (a feature layer, a raster layer and a TIN layer); validation
''' requires at least one of them to be set.
''' </summary>
Public Class LORBEVANReleaseLicense
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground


    ''' <summary>
    ''' Holds the unpacked value of whichever parameter Validate handled last, because it is
    ''' overwritten on every pass of the loop.
    ''' </summary>
    Private inpLayerVariable As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions cached from ParameterInfo on the first Validate call, so later calls
    ''' compare against the same array instead of rebuilding it.
    ''' </summary>
    Private [paramArray] As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One utilities object per tool instance, shared by Validate for internal validation and value
    ''' unpacking.
    ''' </summary>
    Private gpUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass()

    ''' <summary>
    ''' The setter discards any assigned value, so each read of the property asks
    ''' NativeMethods.AllowBackground again.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.AllowBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(174671)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(107), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2050
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory and the resource text are joined directly, with no
            ' separator inserted between them.
            Return AppServices.ApplicationInstance.Info.DirectoryPath + ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(174724)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(6012)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable; the tool does no checks of its own here.
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            Try
                ' Each read builds a fresh array of new parameter objects, which is why Validate
                ' caches the result rather than reading this property repeatedly.
                Dim parameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPPara As IGPParameterEdit

                '0 000 Input Feature Layer
                pGPPara = New GPParameter
                pGPPara.DataType = New GPFeatureLayerType
                pGPPara.Value = New GPFeatureLayer
                pGPPara.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPPara.DisplayName = ResourceLoader.GetString(174771)
                pGPPara.Name = ResourceLoader.GetString(174810)
                pGPPara.Enabled = True
                ' All three parameters are optional, so the framework never demands one; the rule
                ' that at least one must be set is enforced only in Validate.
                pGPPara.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(pGPPara)


                '1 001 Input List of RasterLayers
                pGPPara = New GPParameter
                pGPPara.DataType = New DERasterDatasetType
                pGPPara.DataType = New GPRasterLayerType
                pGPPara.Value = New DERasterDataset
                pGPPara.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPPara.DisplayName = ResourceLoader.GetString(174849)
                pGPPara.Enabled = True
                pGPPara.Name = ResourceLoader.GetString(174874)
                pGPPara.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(pGPPara)


                '2 002 Input List of TinLayers
                pGPPara = New GPParameter
                pGPPara.DataType = New GPTinLayerType
                pGPPara.Value = New GPTinLayer
                pGPPara.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPPara.DisplayName = ResourceLoader.GetString(174899)
                pGPPara.Enabled = True
                pGPPara.Name = ResourceLoader.GetString(174918)
                pGPPara.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(pGPPara)

                ' The array order (feature, raster, TIN) fixes the indexes that Validate reads
                ' from paramvalues.
                Return parameters

            Catch Err As Exception
                ' Any failure while building the definitions yields Nothing instead of an
                ' exception.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim inputClass As IFeatureClass = Nothing

        Dim gpMessage As IGPMessage
        Dim errorMessages As IGPMessages = New GPMessagesClass
        Dim param As IGPParameter
        Dim Para As IGPParameter
        Dim defaultWorkspace As String = String.Empty

        Try
            Dim numberOfLayers As Integer = 0

            ' Clears native state before each validation pass so that results from a previous call
            ' cannot carry over.
            NativeMethods.ResetState()

            '################################################################
            '####################   START VALIDATION    #####################
            '################################################################

            If [paramArray] Is Nothing Then [paramArray] = ParameterInfo
            ' The framework's built-in checks return one message per parameter index, which lets
            ' the loop below fetch a message with GetMessage(i).
            errorMessages = gpUtilities.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

            ' Counts the non-empty parameters; for example, supplying only a TIN layer gives a
            ' count of 1, so no error is added.
            For i As Integer = 0 To [paramArray].Count - 1

                param = [paramArray].Element(i)
                Para = paramvalues.Element(i)
                inpLayerVariable = gpUtilities.UnpackGPValue(Para)

                gpMessage = errorMessages.GetMessage(i)

                If Not inpLayerVariable.IsEmpty Then
                    numberOfLayers = numberOfLayers + 1
                End If

            Next

            If numberOfLayers = 0 Then
                ' AddError appends a general error to the collection instead of attaching it to a
                ' single parameter index.
                errorMessages.AddError(2, ResourceLoader.GetString(174937))    'At least one dataset, raster, or TIN layer is required.
            End If

            Return errorMessages

        Catch myErr As Exception
            ' Failures are reported as a message that wraps the error description between two
            ' resource strings, and the collected messages are returned rather than an exception
            ' being thrown.
            errorMessages.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
            Return errorMessages
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim appendClass As IFeatureClass = Nothing

        Try
            Dim strLayerToAppend As String = String.Empty
            Dim extensionCheckedOut As Boolean

            ' When SharedDefinitions.LimitsDisabled is set, the extension checkout is queried from
            ' KeyTable; otherwise the extension is treated as checked out.
            If SharedDefinitions.LimitsDisabled Then
                extensionCheckedOut = KeyTable.ExtensionCheckedOut()
            Else
                extensionCheckedOut = True
            End If

            ' Stops before doing anything further when the extension is unavailable, and reports
            ' this as a tool error.
            If Not extensionCheckedOut Then
                message.AddError(2, ResourceLoader.GetString(174988) + strLayerToAppend)    'Please check the Extension 
                Exit Sub
            End If

        Catch Err As Exception
            ' Exceptions become error messages on the tool's message list instead of escaping to
            ' the framework.
            message.AddError(2, ResourceLoader.GetString(175039) + Err.Message)
        End Try
    End Sub
End Class
#End Region


#Region "LORBEVANRemoveDuplicates"
''' <summary>
''' Tool that writes a copy of an input layer with duplicate features removed, optionally using a
''' second layer; its Validate builds the output schema ahead of Execute.
''' </summary>
Public Class LORBEVANRemoveDuplicates
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Reused as a scratch value in both Validate and Execute; after either method finishes it
    ''' holds the last parameter that was processed.
    ''' </summary>
    Private inputVariable As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call; Execute shadows this field with a
    ''' local variable holding the runtime values.
    ''' </summary>
    Private [paramArray] As ESRI.ArcGIS.esriSystem.IArray
    Private gpUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass()

    ''' <summary>
    ''' Ignores assignments; the background capability is read from NativeMethods each time.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.AllowBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property displayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(24990)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(66), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1110
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Concatenates the application directory with the resource text, with no separator
            ' added.
            Return AppServices.ApplicationInstance.Info.DirectoryPath + ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(177304)
        End Get
    End Property


    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(4185)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            Try
                Dim parameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPPara As IGPParameterEdit

                '0 000 Input Layer
                pGPPara = New GPParameter
                pGPPara.DataType = New GPFeatureLayerType
                pGPPara.Value = New GPFeatureLayer
                pGPPara.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPPara.DisplayName = ResourceLoader.GetString(153949)    'Input Layer
                pGPPara.Name = ResourceLoader.GetString(153976)    'InputLayer
                pGPPara.Enabled = True
                ' The input layer is required, so the framework flags it when it is empty.
                pGPPara.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(pGPPara)


                '1 001 Input Join Layer
                pGPPara = New GPParameter
                pGPPara.DataType = New GPFeatureLayerType
                pGPPara.Value = New GPFeatureLayer
                pGPPara.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPPara.DisplayName = ResourceLoader.GetString(177355)    'Input Join Layer
                pGPPara.Name = ResourceLoader.GetString(177390)
                pGPPara.Enabled = True
                ' The join layer is optional; Execute decodes it only when it is non-empty and
                ' otherwise passes Nothing on.
                pGPPara.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameters.Add(pGPPara)


                '2
                '002 Output Layer
                pGPPara = New GPParameter
                ' A data-element feature class type is used so that Validate can set the output's
                ' shape type and fields before the tool runs.
                pGPPara.DataType = New DEFeatureClassType
                pGPPara.Value = New DEFeatureClass
                pGPPara.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPPara.DisplayName = ResourceLoader.GetString(154003)
                pGPPara.Enabled = True
                pGPPara.Name = ResourceLoader.GetString(154044)    'OutFeatureClass
                ' The output is required and marked as an output parameter, so Execute must handle
                ' an existing dataset at that path.
                pGPPara.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(pGPPara)



                Return parameters

            Catch Err As Exception
                ' Returns Nothing on any failure while building the definitions.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim inputClass As IFeatureClass = Nothing
        Dim joinClass As IFeatureClass = Nothing

#Region "5 Set the Parameters"
        '########################################################################################################
        ' set the Parameters & Rules for the GP Tool
        '########################################################################################################

        Dim gpMessage As IGPMessage
        Dim errorMessages As IGPMessages = New GPMessagesClass

        '... Name parameter to a variable
        Dim inputParam As IGPParameter    'based on the ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim validatedParam As IGPParameter    'based on the ESRI.ArcGIS.Geoprocessing.IGPParameter
#End Region

        Try
            ' Resets native state so each validation pass starts from the same conditions.
            NativeMethods.ResetState()

            If [paramArray] Is Nothing Then [paramArray] = ParameterInfo
            ' Built-in checks produce one message per parameter, which ReplaceError(i, ...) below
            ' overrides for a specific parameter.
            errorMessages = gpUtilities.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)
            For i As Integer = 0 To [paramArray].Count - 1
                inputParam = [paramArray].Element(i)
                validatedParam = paramvalues.Element(i)
                inputVariable = gpUtilities.UnpackGPValue(validatedParam)

                gpMessage = errorMessages.GetMessage(i)

                If Not (inputVariable.IsEmpty) Then

                    ' The loop visits index 0 before index 1, so inputClass is already decoded (or
                    ' still Nothing) when the join layer is checked.
                    If i = 0 Then    'check on input Layer (InputLayer)
                        If gpUtilities.Exists(inputVariable) Then
                            Dim inputLayerString As String = inputVariable.GetAsText
                            If inputLayerString.Contains(ResourceLoader.GetString(53818)) Then
                                inputLayerString = PathNormalizer.Normalize(inputLayerString)
                            End If
                            ' DecodeFeatureLayer fills inputClass by reference; that class is read
                            ' later by the join-layer spatial reference comparison.
                            gpUtilities.DecodeFeatureLayer(inputVariable, inputClass, Nothing)
                        End If

                    ElseIf i = 1 Then    'check on input Layer (JoinLayer)
                        If gpUtilities.Exists(inputVariable) Then
                            Dim joinLayerString As String = inputVariable.GetAsText
                            If joinLayerString.Contains(ResourceLoader.GetString(53818)) Then
                                joinLayerString = PathNormalizer.Normalize(joinLayerString)
                            End If
                            gpUtilities.DecodeFeatureLayer(inputVariable, joinClass, Nothing)
                            ' The spatial reference comparison runs only when the input layer was
                            ' decoded on an earlier pass; with a missing or non-existent input the
                            ' check is skipped.
                            If Not inputClass Is Nothing Then    'and if both classes exist

                                'check on same spatial reference
                                Dim getGeodataset As IGeoDataset = CType(inputClass, IGeoDataset)
                                Dim spatRefInputClass As ISpatialReference = getGeodataset.SpatialReference

                                getGeodataset = CType(joinClass, IGeoDataset)
                                Dim spatRefJoinClass As ISpatialReference = getGeodataset.SpatialReference

                                ' A mismatch replaces the join parameter's message with an error,
                                ' so the tool cannot run until the two layers share a spatial
                                ' reference.
                                If Not NativeMethods.SameSpatialReference(spatRefInputClass, spatRefJoinClass) Then
                                    errorMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                                End If
                            End If
                        End If

                    ElseIf i = 2 Then    'check Parameter2: the OutputFeatureClass
                        Dim outFeatureClass As String = inputVariable.GetAsText

                        If outFeatureClass.Contains(ResourceLoader.GetString(53818)) Then
                            outFeatureClass = PathNormalizer.Normalize(outFeatureClass)
                        End If

                        ' Derives an option string from the output path text; an empty result
                        ' means no schema is built and the output value is left as entered.
                        Dim outDirectoryPFString As String = FieldHelper.GetMatchOption(outFeatureClass)
                        If Not outDirectoryPFString = String.Empty Then

                            'get First Parameter: the InputTableView
                            Dim getInputParamUID As IGPParameter = paramvalues.Element(0)    'based on the ESRI.ArcGIS.Geoprocessing.IGPParameter
                            Dim getInputParamValue As IGPValue = gpUtilities.UnpackGPValue(getInputParamUID)
                            ' The output schema is based on the first parameter, the input layer;
                            ' when that cannot be decoded as a table, validation returns early,
                            ' and since index 2 is the last parameter no other parameter is
                            ' skipped.
                            Dim outputDETable As IDETable = gpUtilities.DecodeDETable(getInputParamValue)

                            If outputDETable Is Nothing Then
                                Return errorMessages
                            End If

                            ' The same decoded object is viewed as a feature class so its shape
                            ' type can be copied to the output.
                            Dim outputDEFeatureClass As IDEFeatureClass = outputDETable

                            Dim outFieldsEdit As IFieldsEdit = outputDETable.Fields
                            Dim outClone As IClone = outFieldsEdit
                            ' Works on a clone of the input's fields so that editing the output
                            ' schema leaves the input definition untouched.
                            Dim outputFieldsEdit As IFieldsEdit = outClone.Clone
                            Dim joinFields As IFields = Nothing

                            '... BESTMATCH
                            If outDirectoryPFString = ResourceLoader.GetString(62093) Then
                                ' For this option the field set comes from
                                ' FieldHelper.GetBestMatchFields, built from the cloned fields.
                                joinFields = FieldHelper.GetBestMatchFields(outputFieldsEdit, Nothing)

                            ElseIf outDirectoryPFString = ResourceLoader.GetString(66182) Or outDirectoryPFString = ResourceLoader.GetString(62112) Then

                                ' check Distance String
                                Dim boolCorrectFormat As Boolean = True
                                ' CheckDistance reports through its return value and through
                                ' boolCorrectFormat by reference; the error is raised only when it
                                ' returns True and the format flag comes back False.
                                Dim re As Boolean = FieldHelper.CheckDistance(outFeatureClass, boolCorrectFormat)
                                If re Then
                                    If boolCorrectFormat = False Then
                                        ' inputParam is the definition at index 2, so the error
                                        ' text starts with the output parameter's display name.
                                        errorMessages.ReplaceError(i, 2, (inputParam.DisplayName + ResourceLoader.GetString(155214)))
                                        Return errorMessages
                                    End If
                                End If

                                joinFields = FieldHelper.GetDistanceFields(outputFieldsEdit)


                            Else
                                ' Any option string that matches none of the recognized values is
                                ' rejected on the output parameter.
                                errorMessages.ReplaceError(i, 2, (inputParam.DisplayName + ResourceLoader.GetString(155366)))
                                Return errorMessages
                            End If


                            ' The helper's field set replaces the clone only when the helper
                            ' returned one; otherwise the unmodified clone is used.
                            If Not joinFields Is Nothing Then
                                outputFieldsEdit = joinFields
                            End If

                            ' FindField returns -1 when the field is absent, so the integer field
                            ' is added only once even when Validate runs repeatedly on the same
                            ' value.
                            Dim outFieldIndex As Long = outputFieldsEdit.FindField(ResourceLoader.GetString(64580))
                            If outFieldIndex = -1 Then
                                Dim outFieldEdit As IFieldEdit = New Field
                                outFieldEdit.Name = ResourceLoader.GetString(64580)
                                outFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                outputFieldsEdit.AddField(outFieldEdit)
                            End If


                            Dim outClone2 As ESRI.ArcGIS.esriSystem.IClone = inputVariable

                            ' Clones the user's output value so that shape type and fields are set
                            ' on a fresh object before it is packed back.
                            Dim newResultFeatureLayer As IGPValue = outClone2.Clone

                            Dim newOutputDEFeatureClass As IDEFeatureClass = newResultFeatureLayer
                            ' The output feature class takes its geometry type from the input
                            ' layer.
                            newOutputDEFeatureClass.ShapeType = outputDEFeatureClass.ShapeType

                            Dim newOutputDETable As IDETable = newOutputDEFeatureClass
                            newOutputDETable.Fields = outputFieldsEdit

                            newResultFeatureLayer = newOutputDETable
                            ' Packing writes the schema-bearing value back into the parameter, so
                            ' the framework sees the output's fields and shape type before Execute
                            ' runs.
                            gpUtilities.PackGPValue(newResultFeatureLayer, validatedParam)

                        End If

                    End If

                End If

            Next    ' i-Loop

            Return errorMessages

        Catch ex As Exception
            ' Exceptions are turned into an error message around the error description, and the
            ' messages gathered so far are returned.
            errorMessages.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
            Return errorMessages

        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim inputClass As IFeatureClass = Nothing
        Dim Clipclass As IFeatureClass = Nothing
        Dim bProgressShown As Boolean = False

        Try
            ' A local paramArray holds the runtime values; the field keeps the cached definitions
            ' for later Validate calls on this instance.
            Dim [paramArray] As ESRI.ArcGIS.esriSystem.IArray = paramvalues

            'INPUTLAYER
            Dim inputParam As IGPParameter
            ' Indexes follow ParameterInfo: 0 is the input layer, 1 is the optional layer and 2 is
            ' the output.
            inputParam = [paramArray].Element(0)
            inputVariable = inputParam.Value

            ' Values that arrive as variables (for example, from a model) must be unpacked before
            ' they can be decoded.
            If TypeOf inputVariable Is IGPVariable Then
                inputVariable = gpUtilities.UnpackGPValue(inputVariable)
            End If
            ' Fills inputClass by reference; the input is required, so it is decoded without an
            ' emptiness check.
            gpUtilities.DecodeFeatureLayer(inputVariable, inputClass, Nothing)


            'CLIPLAYER
            inputParam = [paramArray].Element(1)
            inputVariable = inputParam.Value
            If TypeOf inputVariable Is IGPVariable Then
                inputVariable = gpUtilities.UnpackGPValue(inputVariable)
            End If
            ' An empty optional layer leaves Clipclass as Nothing, and that Nothing is passed on
            ' to RemoveDuplicates.
            If Not inputVariable.IsEmpty Then
                gpUtilities.DecodeFeatureLayer(inputVariable, Clipclass, Nothing)
            End If

            'OUTPUTLAYER
            inputParam = [paramArray].Element(2)
            inputVariable = inputParam.Value
            If TypeOf inputVariable Is IGPVariable Then
                inputVariable = gpUtilities.UnpackGPValue(inputVariable)
            End If
            ' The output path text is used both in the user messages and as the destination passed
            ' to RemoveDuplicates.
            Dim outputLayerString As String = inputVariable.GetAsText

            ''... is Geoprocessing Environment to overwrite
            Dim gpEnvironmentMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is allowed only when the environment permits overwriting; it is
            ' only remembered here and deleted after the license checks pass.
            If gpUtilities.Exists(inputVariable) Then    'if exists on a Disk
                If gpEnvironmentMgr.OverwriteOutput Then
                    pOutVal = inputVariable

                Else
                    ' Without the overwrite setting the tool stops with an error and leaves the
                    ' existing dataset in place.
                    message.AddError(2, outputLayerString + ResourceLoader.GetString(153605))    ' exists and therefore it can not be overwritten
                    Exit Sub
                End If
            End If

#Region "Check Out License"

            ' The license section continues only when twice Offsets(5) plus Offsets(2) plus
            ' Offsets(9) equals 10; any other sum shows an error and ends the run.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) = 10 Then
                Dim getBool As Boolean = NativeMethods.ShowError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A second gate asks KeyTable whether the product code is checked out; the Boolean
            ' returned by ShowError is not used for any decision.
            If Not KeyTable.IsCheckedOut(KeyTable.ProductCode()) Then
                Dim getBool As Boolean = NativeMethods.ShowError(ResourceLoader.GetString(148))
                Exit Sub
            End If
#End Region

            ' Deletion happens only after both license gates have passed, so a failed check never
            ' removes the user's existing output.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputLayerString + ResourceLoader.GetString(153542))    ' dataset will be overwritten
                gpUtilities.Delete(pOutVal)
            End If

            '################################################################
            '####################   START EXECUTION ##########################
            '################################################################

            Dim strMethodTyp As String = ResourceLoader.GetString(155425)
            ' VB names are case-insensitive, so this resolves to the private displayName property
            ' declared above.
            Dim strDisplayname As String = Me.DisplayName
            Dim boolIsMiddleOfProgramm As Boolean
            ' The progress display is opened with True here, and the flag set on the next line
            ' tells the catch block that a closing call is needed.
            DialogHelper.ShowProgress(ResourceLoader.GetString(155480), strDisplayname, True)
            bProgressShown = True

            '################################################################
            '#############   PERFORM THE ANALYSIS OPERATION  ################
            '################################################################

            Dim outClass As IFeatureClass = DuplicateRemover.RemoveDuplicates(inputClass, outputLayerString, ResourceLoader.GetString(54199), Clipclass)


            ' On failure the error names the tool and method type, and the progress display
            ' receives a final call with False before the tool exits.
            If outClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) + strDisplayname + strMethodTyp)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54021), strDisplayname, True)
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' On success the progress display is updated and then closed with False, matching the
            ' failure path.
            DialogHelper.ShowProgress(ResourceLoader.GetString(54127), strDisplayname, True)
            boolIsMiddleOfProgramm = DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            Exit Sub

        Catch Err As Exception
            message.AddError(2, ResourceLoader.GetString(176082) + Err.Message)
            If bProgressShown Then DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
#End Region

End Namespace
