' Runs a select-by-attributes geoprocessing step: it hands the input layer's feature class, the
' output path and an optional where clause to BufferBuilder.GPSelectByAttributes. ParameterInfo
' defines three parameters, and Validate and Execute read the runtime values by the same indexes:
' 0 for the input layer, 1 for the output and 2 for the where clause. Changing that order means
' changing all three members. During validation the output's schema is rebuilt from the input's
' fields plus fields chosen by the map name taken from the output path. Execute decodes the
' values, handles an existing output, runs license checks, then writes progress entries through
' DialogHelper.MSGSave2Map.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPToolBackground as well as IGPFunction so the framework can ask whether the tool
''' may run in the background.
''' </summary>
Public Class LORBEVANSelectAndExport
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute. Each parameter read overwrites it, so it holds
    ''' nothing meaningful between calls.
    ''' </summary>
    Private pInValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call. Execute declares a local with the
    ''' same name and never reads this field.
    ''' </summary>
    Private pParameters As IArray
    ''' <summary>
    ''' Used for unpacking and packing values, existence checks and deleting an existing output.
    ''' </summary>
    Private pUtilities As GPUtilities


    Public Sub New()
        pUtilities = New GPUtilitiesClass
    End Sub

#Region "IGPFunction Members"

    ''' <summary>
    ''' Values assigned to this property are discarded. The getter always defers to
    ''' NativeMethods.IsBackgroundEnabled.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(16024)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(33), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1145
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(177425)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3041)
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

        Return KeyTable.IsLicensed()

    End Function

    ''' <summary>
    ''' Builds a fresh array on every call; any exception during construction yields Nothing instead
    ''' of a partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            'The ParameterInfo method returns an Esri IArray value containing the input parameters as IGPParameter objects in the following order:
            '1. Input Features (Feature Layer value)
            '2. Output Feature class (Feature class value)
            '3. Where clause (SQL expression value)

            Try
                Dim gpParameters As IArray = New ArrayClass
                Dim pParam As IGPParameterEdit

                'input feature
                pParam = New GPParameterClass
                With pParam
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(153949)
                    ' This name is also the dependency target of the where-clause parameter, so
                    ' both must read the same resource.
                    .Name = ResourceLoader.GetString(153976)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                gpParameters.Add(pParam)

                'output feature
                pParam = New GPParameterClass
                With pParam
                    ' A DE feature class value lets Validate clone it and then set ShapeType and
                    ' Fields on the copy.
                    .DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                    .Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceLoader.GetString(154003)
                    .Enabled = True
                    .Name = ResourceLoader.GetString(154044)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                gpParameters.Add(pParam)

                'sql 
                pParam = New GPParameterClass
                With pParam
                    .DataType = New GPSQLExpressionType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceLoader.GetString(177474)
                    .Enabled = True
                    ' Ties the SQL expression to the input parameter by name, so the expression
                    ' builder works against that layer's fields.
                    .AddDependency(ResourceLoader.GetString(153976))
                    .Name = ResourceLoader.GetString(177503)
                    ' When the clause is left empty, Execute still reads its text and passes it on
                    ' unchanged.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                End With
                gpParameters.Add(pParam)

                Return gpParameters
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's internal validation first, then adds custom checks. When updateValues
    ''' is set, it also rewrites the output parameter's schema. It returns messages indexed like the
    ''' parameters.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues _
                                          As ESRI.ArcGIS.esriSystem.IArray, _
                                          ByVal updateValues As Boolean, _
                                          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                                          As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim FeatureCls As IFeatureClass = Nothing
        Dim gpMessage As IGPMessage
        Dim gpMessages As IGPMessages = New GPMessagesClass
        Dim i As Integer
        Dim gpParam, paramvar As IGPParameter
        Dim sLayerName As String = String.Empty

        Try
            ' The license manager is initialized before any value is inspected.
            Call NativeMethods.InitializeLicenseManager()

            ' Populated only once; later calls reuse the cached definitions.
            If pParameters Is Nothing Then pParameters = Me.ParameterInfo

            'use helper function to internally validate
            gpMessages = pUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)
            'check if the value entered for parameter is valid
            For i = 0 To pParameters.Count - 1

                gpParam = pParameters.Element(i)
                paramvar = paramvalues.Element(i)
                pInValue = pUtilities.UnpackGPValue(paramvar)

                gpMessage = gpMessages.GetMessage(i)

                ' Empty values get no custom checks, so an unset output leaves its schema
                ' untouched.
                If Not pInValue.IsEmpty Then
                    'check for the feature layer and feature class
                    'params: input feature
                    If i = 0 Then
                        If pUtilities.Exists(pInValue) Then
                            sLayerName = pInValue.GetAsText
                            ' A text containing the resource-defined marker is treated as a path
                            ' and reduced to a layer name.
                            If sLayerName.Contains(ResourceLoader.GetString(53818)) Then sLayerName = PathNormalizer.GetLayerNameByPath(sLayerName)

                        End If
                        'param: output features
                    ElseIf i = 1 Then
                        Dim sTablePath As String = pInValue.GetAsText
                        If sTablePath.Contains(ResourceLoader.GetString(53818)) Then sTablePath = PathNormalizer.GetLayerNameByPath(sTablePath)
                        ' An empty map name skips the schema rebuild altogether.
                        Dim sMapName As String = FieldHelper.GetMapNameByPath(sTablePath)
                        If Not sMapName = String.Empty Then
                            Dim inputParam As IGPParameter = paramvalues.Element(0)
                            Dim inputValue As IGPValue = pUtilities.UnpackGPValue(inputParam)
                            Dim DEClass As IDETable = pUtilities.DecodeDETable(inputValue)
                            ' If the input cannot be decoded as a table, the loop ends and the
                            ' output keeps its current schema.
                            If DEClass Is Nothing Then Exit For

                            Dim deFeatureClass As IDEFeatureClass = DEClass
                            Dim pDeFieldEdit As IFieldsEdit = DEClass.Fields
                            Dim pCloneDEField As IClone = pDeFieldEdit
                            ' The input's fields are cloned so that adding map fields never alters
                            ' the input dataset's definition.
                            Dim pFieldsEdit As IFieldsEdit = pCloneDEField.Clone

                            Dim pField As IFields = Nothing

                            ' The map name picks the field builder. One resource value uses
                            ' CreateETMapField, two others use CreateBaseMapField, and any other
                            ' name is rejected as an error on the output parameter.
                            If sMapName = ResourceLoader.GetString(62093) Then
                                pField = FieldHelper.CreateETMapField(pFieldsEdit, Nothing)
                            ElseIf sMapName = ResourceLoader.GetString(66182) Or sMapName = ResourceLoader.GetString(62112) Then
                                Dim bIsBabacu As Boolean = True
                                ' IsPortugalBaseMap sets bIsBabacu by reference. The error is
                                ' raised only when it returns True and the flag comes back False;
                                ' when it returns False, base-map fields are still added.
                                If FieldHelper.IsPortugalBaseMap(sTablePath, bIsBabacu) Then
                                    If Not bIsBabacu Then
                                        gpMessages.ReplaceError(i, 2, (gpParam.DisplayName & ResourceLoader.GetString(155214)))
                                        Exit For
                                    End If
                                End If
                                pField = FieldHelper.CreateBaseMapField(pFieldsEdit)

                            Else
                                gpMessages.ReplaceError(i, 2, (gpParam.DisplayName & ResourceLoader.GetString(155366)))
                                Exit For
                            End If
                            ' If the builder returns Nothing, the plain clone of the input fields
                            ' is kept.
                            If Not pField Is Nothing Then
                                pFieldsEdit = pField
                            End If

                            'rebuild the class
                            Dim gpClone As IClone = pInValue
                            ' The output value is cloned, so the schema is set on a copy before it
                            ' is packed back.
                            Dim gpOutValue As IGPValue = gpClone.Clone
                            Dim pDEFeatureClass As IDEFeatureClass = gpOutValue
                            ' The geometry type is copied from the input, since the output holds
                            ' the same features.
                            pDEFeatureClass.ShapeType = deFeatureClass.ShapeType

                            Dim datasetObj As IDETable = pDEFeatureClass
                            datasetObj.Fields = pFieldsEdit

                            gpOutValue = datasetObj
                            ' Packing into paramvar makes the derived schema visible to the
                            ' framework and to later tools in a model.
                            pUtilities.PackGPValue(gpOutValue, paramvar)

                        End If
                    ElseIf i = 2 Then
                    End If
                End If

            Next

            Return gpMessages

        Catch
            ' Any failure in the custom checks becomes an error message that includes the
            ' exception text, instead of an exception thrown to the framework.
            gpMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the three values in parameter order and stops via Exit Try on any failed check. It
    ''' then deletes an existing output if allowed, runs the selection and logs start and end
    ''' entries.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues _
          As ESRI.ArcGIS.esriSystem.IArray, _
          ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
          ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim FeatureCls As IFeatureClass = Nothing
        Dim bLogOpen As Boolean = False

        Try

            Dim query As String
            Dim sFoutput As String
            Dim pQFilter As IQueryFilter

            ' Execute reads the runtime values from a local array, which follows the same index
            ' order as ParameterInfo.
            Dim pParameters As IArray = paramvalues

            Dim gpParam As IGPParameter = pParameters.Element(0)
            pInValue = gpParam.Value

            ' Model variables wrap their value, so it is unpacked before decoding. The same step
            ' is repeated for each parameter.
            If TypeOf pInValue Is IGPVariable Then pInValue = pUtilities.UnpackGPValue(pInValue)
            'get the feature layer and feature class
            pQFilter = Nothing
            ' FeatureCls and pQFilter are filled by reference from the layer.
            pUtilities.DecodeFeatureLayer(pInValue, FeatureCls, pQFilter)

            gpParam = pParameters.Element(1)
            pInValue = gpParam.Value
            If TypeOf pInValue Is IGPVariable Then pInValue = pUtilities.UnpackGPValue(pInValue)
            sFoutput = pInValue.GetAsText

            Dim settings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is either marked for deletion when overwrite is on, or stops the
            ' run with an error.
            If pUtilities.Exists(pInValue) Then
                If settings.OverwriteOutput Then
                    ' Delete the existing outputs once the checks below have passed
                    pOutVal = pInValue
                Else
                    message.AddError(2, sFoutput & ResourceLoader.GetString(153605))
                    Exit Try
                End If
            End If
            'get the sql expression
            gpParam = pParameters.Element(2)
            pInValue = gpParam.Value
            If TypeOf pInValue Is IGPVariable Then pInValue = pUtilities.UnpackGPValue(pInValue)
            query = pInValue.GetAsText

            ' Execution continues only if twice the sixth lookup entry plus the third and the
            ' tenth equals 10. For example, entries 3, 2 and 2 give 2*3+2+2 = 10.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Call NativeMethods.ShowError(ResourceLoader.GetString(148))
                Exit Try
            End If

            ' A failed key check shows the same error dialog and stops before anything is deleted
            ' or written.
            If Not KeyTable.RunCheck(KeyTable.FeatureKey()) Then
                Call NativeMethods.ShowError(ResourceLoader.GetString(148))
                Exit Try
            End If

            ' Deleting here, after both checks, means a run that stops early leaves the existing
            ' output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sFoutput & ResourceLoader.GetString(153542))
                pUtilities.Delete(pOutVal)
            End If

            Dim sVal As String = ResourceLoader.GetString(155425)
            Dim sCap As String = DisplayName
            Dim sMap As String = ResourceLoader.GetString(155480)
            Dim bMsg As Boolean = True

            ' bLogOpen is set only after this first log call, so the Catch makes the closing call
            ' only when an opening entry was written.
            Call DialogHelper.MSGSave2Map(sMap, sCap, bMsg)
            bLogOpen = True


            ' A Nothing result is treated as failure; otherwise FeatureCls now refers to the
            ' output feature class.
            FeatureCls = BufferBuilder.GPSelectByAttributes(FeatureCls, sFoutput, ResourceLoader.GetString(54199), query)
            ' On failure an error message is added, a failure entry is logged, and the log is
            ' closed with the same closing call used on success.
            If FeatureCls Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & sCap & sVal)
                sMap = ResourceLoader.GetString(54021)
                bMsg = True
                Call DialogHelper.MSGSave2Map(sMap, sCap, bMsg)
                '
                sMap = ResourceLoader.GetString(54036)
                sVal = ""
                bMsg = False
                Call DialogHelper.MSGSave2Map(sMap, sVal, bMsg)

                Exit Try
            End If

            ' On success a completion entry is logged, then the closing call with resource 54036,
            ' an empty text and False.
            sMap = ResourceLoader.GetString(54127)
            bMsg = True
            Call DialogHelper.MSGSave2Map(sMap, sCap, bMsg)
            '
            sMap = ResourceLoader.GetString(54036)
            sCap = ""
            bMsg = False
            Call DialogHelper.MSGSave2Map(sMap, sCap, bMsg)

        Catch
            message.AddError(2, ResourceLoader.GetString(177532) & Err.Description)
            ' Repeats the closing call from the normal paths, so an exception after the log was
            ' opened still leaves it closed.
            If bLogOpen Then Call DialogHelper.MSGSave2Map(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

#End Region


End Class
End Namespace
