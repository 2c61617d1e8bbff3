' Defines a geoprocessing tool that reads a polygon feature layer, an output feature class, an
' identifier field and an optional flag, then builds a polygon adjacency result. The framework
' reads ParameterInfo to get four parameter definitions. Validate caches those definitions and,
' for the output parameter, derives an output schema from the input's fields. Execute then unpacks
' the values at indexes 0 to 3, handles an existing output, runs licence checks and calls one of
' two PolygonGeneralizer routines, chosen by the flag. Both methods overwrite the shared gpValue
' field for each parameter, so every index they read must follow the order that ParameterInfo
' builds.
#Region "Imports"
Imports App
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing

#End Region

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool's metadata, parameters, validation and execution, and
''' IGPToolBackground so the framework can ask whether the tool may run in the background.
''' </summary>
Public Class LORBEVANPolygonAdjacency
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground

#Region "Class Constructor"
    Public Sub New()
        ' Validate and Execute both call through gpUtils, so every instance must be created
        ' through this constructor before the framework uses it.
        gpUtils = New GPUtilities
    End Sub
#End Region


#Region "IGPToolbackground Implementations"

    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The answer comes from NativeMethods.IsOK() on every read, and the setter below
            ' discards the assigned value, so the framework cannot change it.
            Return NativeMethods.IsOK()
        End Get
        Set(ByVal pcrib As Boolean)

        End Set
    End Property

#End Region

#Region "IGPFunction Implementations"

    Private ReadOnly Property DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute also reads this property as the tool name shown in its progress labels.
            Return ResourceLoader.GetHelpString(40693)
        End Get
    End Property
    Private ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.GetFunctionName(106)
        End Get
    End Property
    Private ReadOnly Property HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1067
        End Get
    End Property
    Private ReadOnly Property HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined directly to a resource string,
            ' with no separator added here, so any separator must come from that string.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetHelpString(127195)
        End Get
    End Property
    Private ReadOnly Property MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetHelpString(184304)
        End Get
    End Property
    Private ReadOnly Property Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetHelpString(5969)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to build its standard parameter dialog.
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Checks the licence with no argument, while Execute checks it again through the
        ' KeyTable.IsOK overload that takes the days since install.
        Return KeyTable.IsOK()
    End Function

    ''' <summary>
    ''' Builds a new array on every read, and the order of the Add calls sets the indexes that
    ''' Validate and Execute use: 0 input layer, 1 output feature class, 2 field, 3 flag. Any
    ''' exception returns Nothing, and Validate then retries on its next call because its cache
    ''' stays Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim gpCLSID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
            Try
                ' This UID becomes the ControlCLSID of the field parameter further down, so that
                ' parameter is edited with the control it names.
                gpCLSID.Value = ResourceLoader.GetHelpString(152444)

                Dim gpParams As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim gpParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Dim featureClassDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Limits the input to polygon geometry, which makes the layer parameter accept
                ' only polygon layers.
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                gpParam.DataType = New GPFeatureLayerType
                gpParam.Domain = featureClassDomain
                gpParam.Value = New GPFeatureLayer
                gpParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                gpParam.DisplayName = ResourceLoader.GetHelpString(153949)
                ' The field parameter declares a dependency on this parameter through the same
                ' resource string, 153976, so both places must keep using one value.
                gpParam.Name = ResourceLoader.GetHelpString(153976)
                gpParam.Enabled = True
                gpParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                gpParams.Add(gpParam)


                gpParam = New GPParameter

                ' The output starts as an empty DEFeatureClass, and Validate later replaces it
                ' with a clone that carries the derived schema.
                gpParam.DataType = New DEFeatureClassType
                gpParam.Value = New DEFeatureClass
                gpParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                gpParam.DisplayName = ResourceLoader.GetHelpString(154003)
                gpParam.Enabled = True
                gpParam.Name = ResourceLoader.GetHelpString(154044)
                gpParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                gpParams.Add(gpParam)


                gpParam = New GPParameter
                gpParam.DataType = New FieldType
                gpParam.Value = New Field

                Dim fieldDomain As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain

                ' The identifier field may be a short integer, long integer, string or OID field,
                ' and any other field type is rejected by the domain.
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                fieldDomain.AddType(esriFieldType.esriFieldTypeOID)

                gpParam.Domain = fieldDomain

                gpParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                gpParam.DisplayName = ResourceLoader.GetHelpString(184355)
                gpParam.Enabled = True
                ' The dependency on the input layer parameter means the field choices are taken
                ' from the fields of the selected layer.
                gpParam.AddDependency(ResourceLoader.GetHelpString(153976))
                gpParam.Name = ResourceLoader.GetHelpString(184372)
                gpParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                gpParam.ControlCLSID = gpCLSID

                gpParams.Add(gpParam)


                gpParam = New GPParameter
                gpParam.DataType = New GPBooleanType
                gpParam.Value = New GPBoolean
                gpParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                gpParam.DisplayName = ResourceLoader.GetHelpString(184389)
                gpParam.Enabled = True

                gpParam.Name = ResourceLoader.GetHelpString(184464)
                ' Optional, yet Execute casts its value to IGPBoolean and reads Value without
                ' first checking for empty.
                gpParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                gpParams.Add(gpParam)
                Return gpParams
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim gpMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New GPMessages
        Try

            ' If the licence check throws, the Catch below turns the exception into a single error
            ' message.
            NativeMethods.CheckLicense()
            ' The parameter list is built once and cached here. Execute reads its run-time values
            ' from a local array.
            If gpParams Is Nothing Then gpParams = ParameterInfo
            ' InternalValidate returns one message per parameter in the same order, which is why
            ' GetMessage and ReplaceError are indexed by the loop counter i.
            gpMessages = gpUtils.InternalValidate(gpParams, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To gpParams.Count - 1
                Dim gpParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = gpParams.Element(i)
                Dim gpParamx As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(i)
                ' Overwrites the shared gpValue field on every pass, so it holds only the current
                ' parameter's value.
                gpValue = gpUtils.UnpackGPValue(gpParamx)
                Dim gpMessage As ESRI.ArcGIS.Geodatabase.IGPMessage = gpMessages.GetMessage(i)

                ' Empty values are skipped, so no output schema is derived until the output
                ' parameter has a value.
                If Not gpValue.IsEmpty() Then
                    Select Case (i)
                        Case 0
                            ' Grab the target feature class
                            If gpUtils.Exists(gpValue) Then
                                Dim FC As String = gpValue.GetAsText
                                If FC.Contains(ResourceLoader.GetHelpString(53818)) Then FC = PathNormalizer.GetFCFromFCFullPath(FC)
                            End If
                        Case 1
                            Dim Output As String = gpValue.GetAsText
                            If Output.Contains(ResourceLoader.GetHelpString(53818)) Then Output = PathNormalizer.GetFCFromFCFullPath(Output)
                            ' The schema label taken from the output path decides how the output
                            ' fields are built, and an empty label leaves the output value as the
                            ' user entered it.
                            Dim substring As String = FieldHelper.GetSchemaFromESRIPath(Output)
                            If Not substring = String.Empty Then

                                Dim gpParamY As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                                Dim gpValuey As ESRI.ArcGIS.Geodatabase.IGPValue = gpUtils.UnpackGPValue(gpParamY)
                                Dim tempGDBTable As ESRI.ArcGIS.Geodatabase.IDETable = gpUtils.DecodeDETable(gpValuey)
                                ' When the input value cannot be decoded as a table, Exit For ends
                                ' the loop, so no parameter after index 1 is examined in this
                                ' pass.
                                If tempGDBTable Is Nothing Then
                                    Exit For
                                End If
                                Dim q As IDEFeatureClass = tempGDBTable

                                Dim schemaDup As IFieldsEdit = tempGDBTable.Fields

                                ' The input's fields are cloned through IClone so the edits that
                                ' follow change a copy and not the input table's field set.
                                Dim clone As IClone = schemaDup
                                Dim newFieldsNoShape As IFieldsEdit = clone.Clone

                                Dim appf As IFields = Nothing
                                ' One schema value builds the fields with the GDB helper, and two
                                ' others use the SDE helper after a table name check. Any other
                                ' value puts an error on parameter 1 and stops the loop.
                                Select Case substring
                                    Case ResourceLoader.GetHelpString(62093)
                                        Dim conversionDict As System.Collections.Generic.Dictionary(Of String, String) = Nothing
                                        appf = FieldHelper.CreateOutputFieldsGDB(CType(newFieldsNoShape, IFields), conversionDict)
                                    Case ResourceLoader.GetHelpString(66182), ResourceLoader.GetHelpString(62112)
                                        Dim SupportLongTableName As Boolean = True
                                        ' An error is raised only when the helper returns True and
                                        ' reports that long names are unsupported, and when the
                                        ' helper returns False the fields are built anyway.
                                        If FieldHelper.CanSupportLongTableNames(Output, SupportLongTableName) Then
                                            If Not SupportLongTableName Then
                                                gpMessages.ReplaceError(i, 2, gpParam.DisplayName & ResourceLoader.GetHelpString(155214))
                                                Exit For
                                            End If
                                        End If
                                        appf = FieldHelper.CreateOutputFieldsSDE(CType(newFieldsNoShape, IFields))
                                    Case Else
                                        gpMessages.ReplaceError(i, 2, gpParam.DisplayName & ResourceLoader.GetHelpString(155366))
                                        Exit For
                                End Select
                                ' If the chosen helper returns Nothing, the cloned input fields
                                ' are kept unchanged.
                                If Not appf Is Nothing Then newFieldsNoShape = appf
                                ' FindField returns -1 when the field is absent, and only then is
                                ' a string field with that name added. An existing field of that
                                ' name keeps its current type.
                                Dim fIndx As Long = newFieldsNoShape.FindField(ResourceLoader.GetHelpString(114003))
                                If fIndx = -1 Then
                                    Dim idFld As IFieldEdit = New FieldClass
                                    idFld.Name_2 = ResourceLoader.GetHelpString(114003)
                                    idFld.Type_2 = esriFieldType.esriFieldTypeString
                                    newFieldsNoShape.AddField(idFld)
                                End If

                                ' The output value is cloned, given the input's shape type and the
                                ' new fields, and then packed back into the parameter so the
                                ' framework shows the output schema before the tool runs.
                                clone = CType(gpValue, IClone)
                                Dim newfc As ESRI.ArcGIS.Geodatabase.IGPValue = clone.Clone

                                Dim gpupdatedfields As IDEFeatureClass = newfc
                                gpupdatedfields.ShapeType = q.ShapeType
                                Dim gD As ESRI.ArcGIS.Geodatabase.IDETable = gpupdatedfields
                                gD.Fields = newFieldsNoShape
                                newfc = gD
                                gpUtils.PackGPValue(newfc, gpParamx)
                            End If

                        Case 2

                    End Select
                End If
            Next

            Return gpMessages
        Catch
            ' Any exception in validation is reported as one error, with Err.Description placed
            ' between two resource strings.
            gpMessages.AddError(2, ResourceLoader.GetHelpString(153516) & Err.Description & ResourceLoader.GetHelpString(153523))
            Return gpMessages
        End Try
    End Function
    ''' <summary>
    ''' Reads the run-time values straight from paramvalues by index, not from the cached gpParams.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim featureClass As IFeatureClass = Nothing
        Dim resultFC As IFeatureClass
        Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim outFC As String
        Dim uniqueA As String = String.Empty
        Dim bProgressOpen As Boolean = False
        Try

            Dim gpParams As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            parameter = gpParams.Element(0)
            gpValue = parameter.Value

            ' Values that arrive as IGPVariable are unpacked to the value they hold before they
            ' are decoded.
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtils.UnpackGPValue(gpValue)

            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills featureClass through its ByRef argument, and that feature
            ' class is the input to the generalizer call.
            gpUtils.DecodeFeatureLayer(gpValue, featureClass, queryFilter)

            parameter = gpParams.Element(1)
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtils.UnpackGPValue(gpValue)
            outFC = gpValue.GetAsText

            Dim pSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is remembered for deletion only when the OverwriteOutput
            ' environment is set, and otherwise the tool reports an error and returns before doing
            ' any work.
            If gpUtils.Exists(gpValue) Then
                If pSettings.OverwriteOutput Then
                    pOutVal = gpValue
                Else
                    message.AddError(2, outFC & ResourceLoader.GetHelpString(153605))
                    Exit Sub
                End If
            End If

            parameter = gpParams.Element(2)
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtils.UnpackGPValue(gpValue)
            ' An empty field parameter leaves uniqueA as String.Empty, and that value is passed to
            ' the generalizer unchanged.
            If Not gpValue.IsEmpty Then uniqueA = gpValue.GetAsText

            parameter = gpParams.Element(3)
            gpValue = parameter.Value
            If TypeOf gpValue Is IGPVariable Then gpValue = gpUtils.UnpackGPValue(gpValue)
            Dim gpBoolJKeepCommonSegment As ESRI.ArcGIS.Geoprocessing.IGPBoolean = gpValue
            Dim jKeepCommonSegment = gpBoolJKeepCommonSegment.Value

            ' Both checks report through NativeMethods.Exception_Message and return without adding
            ' anything to the message array.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.Exception_Message(ResourceLoader.GetHelpString(148))
                Exit Sub
            End If
            If Not KeyTable.IsOK(KeyTable.GetDaysFromLastInstall()) Then
                NativeMethods.Exception_Message(ResourceLoader.GetHelpString(148))
                Exit Sub
            End If

            ' The existing output is deleted only after both checks pass, so a failed check leaves
            ' it in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outFC & ResourceLoader.GetHelpString(153542))
                gpUtils.Delete(pOutVal)
            End If

            Dim progLabel = ResourceLoader.GetHelpString(155425)
            Dim toolName As String = DisplayName

            DialogHelper.SetProgressorLabel(ResourceLoader.GetHelpString(155480), toolName, True)
            ' Records that the progress label was set, so the Catch resets it only in that case.
            bProgressOpen = True
            ' True builds the adjacency table result, and False (including an unset checkbox that
            ' reads as False) builds the all-lines result.
            If jKeepCommonSegment Then
                resultFC = PolygonGeneralizer.CreateResults_PolygonAdjacencyTable(featureClass, outFC, uniqueA)
            Else
                resultFC = PolygonGeneralizer.CreateResults_PolygonAdjacencyAllLines(featureClass, outFC, uniqueA)
            End If
            ' A Nothing result is reported as an error, and the progress labels are then reset
            ' before returning.
            If resultFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetHelpString(153836) & toolName & progLabel)
                DialogHelper.SetProgressorLabel(ResourceLoader.GetHelpString(54021), toolName, True)
                DialogHelper.SetProgressorLabel(ResourceLoader.GetHelpString(54036), "", False)
                Exit Sub
            End If
            DialogHelper.SetProgressorLabel(ResourceLoader.GetHelpString(54127), toolName, True)
            DialogHelper.SetProgressorLabel(ResourceLoader.GetHelpString(54036), "", False)
            Exit Sub
        Catch
            ' Errors raised after the progressor opened also reset its label, and earlier errors
            ' add only the message.
            message.AddError(2, ResourceLoader.GetHelpString(181054) & Err.Description)
            If bProgressOpen Then DialogHelper.SetProgressorLabel(ResourceLoader.GetHelpString(54036), "", False)
        End Try

    End Sub

#End Region

#Region "Class Private Variable Declarations"
    ''' <summary>
    ''' gpValue is shared by Validate and Execute; it is scratch space that is overwritten for each
    ''' parameter. gpParams holds the parameter definitions that Validate builds.
    ''' </summary>
    Private gpValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Filled on the first Validate call from ParameterInfo and reused on every later call.
    ''' </summary>
    Private gpParams As ESRI.ArcGIS.esriSystem.IArray

    ''' <summary>
    ''' Shared helper for unpacking, packing, existence checks, deletion and validation in both
    ''' Validate and Execute.
    ''' </summary>
    Private gpUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities


#End Region

End Class
End Namespace
