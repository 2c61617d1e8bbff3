' Provides a geoprocessing tool that turns a layer of contour features into a new point feature
' class, driven by five parameters: input layer, output feature class, point spacing, distance
' from original point, and an optional angle-and-length flag. ParameterInfo defines those
' parameters, and both Validate and Execute address them by index in that same order. Validate
' checks the input's workspace and derives the output schema from the input's fields. Execute
' unpacks each runtime value, handles an existing output, runs the key checks, then calls
' Interpolator.CreatePointsOnContourLines while sending start and end status messages. m_value is
' reused as scratch by both methods.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements the geoprocessing function contract plus background-execution support; holds no
''' per-run state beyond the scratch fields below.
''' </summary>
Public Class LORBEVANInterpolateContours
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch holder overwritten for every parameter in both Validate and Execute, so after a call
    ''' it only holds the last value unpacked.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo; Execute reads the runtime values from a local array.
    ''' </summary>
    Private m_parameters As IArray
    ''' <summary>
    ''' One GPUtilities instance serves both Validate and Execute for unpacking, packing, decoding,
    ''' existence checks and deletion.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilities

#Region "IGPToolBackground Implementations"
    ''' <summary>
    ''' The getter defers to NativeMethods.IsBackgroundAllowed; the setter discards its value, so
    ''' assigning this property has no effect.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
#End Region

#Region "IGeoProcessorFunction Implementations"
    ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Interpolate Contours"
        End Get
    End Property

    ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateFunctionName(68), IName)
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1076
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "InterpolateContours.xml"
        End Get
    End Property

    ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "InterpolateContours"
        End Get
    End Property

    ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property


    Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function


    Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.IsLicensed.
        Return KeyTable.IsLicensed()
    End Function

    Public ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Parameter order is a contract: Validate and Execute read elements 0 to 4 by
            ' position, so inserting or reordering parameters here breaks both.
            Try
                Dim paramArr As IArray = New ArrayClass
                Dim iParam As IGPParameterEdit = New GPParameter()
                Dim featLayerDomain As IGPFeatureClassDomain = New GPFeatureClassDomain()
                ' The input domain admits only the polygon geometry type, so the input layer
                ' picker filters to polygon layers.
                featLayerDomain.AddType(esriGeometryType.esriGeometryPolygon)
                iParam.DataType = New GPFeatureLayerType
                iParam.Domain = featLayerDomain
                iParam.Value = New GPFeatureLayer
                iParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                iParam.DisplayName = ResourceLoader.LORBEVANString(153949)
                iParam.Name = "Input_Contour_Lines"
                iParam.Enabled = True
                iParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                paramArr.Add(iParam)

                ' The output schema is filled in by Validate, which sets a point shape and adds
                ' two fields.
                iParam = New GPParameter
                ' The output starts with an empty DEFeatureClass; its point shape and extra fields
                ' come later from Validate.
                iParam.DataType = New DEFeatureClassType
                iParam.Value = New DEFeatureClass
                iParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                iParam.DisplayName = ResourceLoader.LORBEVANString(154003)
                iParam.Enabled = True
                iParam.Name = "Output_Points"
                iParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                paramArr.Add(iParam)

                iParam = New GPParameter
                ' Spacing and distance are plain doubles with no range domain; Execute converts
                ' their text with CDbl.
                iParam.DataType = New GPDoubleType
                iParam.Value = New GPDouble
                iParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                iParam.DisplayName = ResourceLoader.LORBEVANString(192228)
                iParam.Enabled = True
                iParam.Name = "Point_Spacing"
                iParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                paramArr.Add(iParam)

                iParam = New GPParameter
                iParam.DataType = New GPDoubleType
                iParam.Value = New GPDouble
                iParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                iParam.DisplayName = ResourceLoader.LORBEVANString(192278)
                iParam.Enabled = True
                iParam.Name = "Distance_from_Original_Point"
                iParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                paramArr.Add(iParam)

                iParam = New GPParameter
                iParam.DataType = New GPBooleanType
                iParam.Value = New GPBoolean
                iParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                iParam.DisplayName = ResourceLoader.LORBEVANString(192344)
                iParam.Enabled = True
                iParam.Name = "Calculate_Angle_and_Length"
                ' Only this last parameter is optional, yet Execute still reads element 4 and
                ' casts it to IGPBoolean.
                iParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                paramArr.Add(iParam)

                Return paramArr

            Catch e As Exception
                ' Any failure while building returns Nothing rather than a partial array.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard validation first, then adds tool-specific errors for the input and output
    ''' and rewrites the output's schema so the dialog shows point output with the added fields.
    ''' </summary>
    Public Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim enumLayer As IFeatureClass = Nothing

        Dim gpMessages As IGPMessages = New GPMessages()

        Try
            NativeMethods.RemoveWindowsHandler()
            ' The definitions are built once and cached, so later validations reuse the same
            ' parameter objects.
            If m_parameters Is Nothing Then
                m_parameters = IGPFunction_ParameterInfo
            End If
            ' InternalValidate yields one message per parameter; the ReplaceError calls below rely
            ' on message index i matching parameter index i.
            gpMessages = m_gpUtilities.InternalValidate(m_parameters, paramvalues, updateValues, True, envMgr)

            Dim strValue As String
            Dim gpMessage As IGPMessage
            Dim inLocal As Boolean
            Dim Parameter As IGPParameter


            'Loop through the parameter array (each parameter)
            For i As Integer = 0 To m_parameters.Count - 1 Step 1
                Parameter = CType(m_parameters.Element(i), IGPParameter)
                Dim pValue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                m_value = m_gpUtilities.UnpackGPValue(pValue)
                gpMessage = gpMessages.GetMessage(i)

                ' Empty values are skipped, so an unfilled parameter keeps only the message from
                ' InternalValidate.
                If Not m_value.IsEmpty Then
                    If i = 0 Then
                        ' The input is checked only once it exists; a path containing ".lyr" is
                        ' first passed through PathNormalizer.GetPath.
                        If m_gpUtilities.Exists(m_value) Then
                            strValue = m_value.GetAsText
                            inLocal = strValue.Contains(".lyr")
                            If inLocal Then
                                strValue = PathNormalizer.GetPath(strValue)
                            End If

                            ' The decoded feature class is what CheckExtensionAndWorkspace judges;
                            ' on rejection Exit For also stops processing of the output parameter,
                            ' so its schema is not derived.
                            m_gpUtilities.DecodeFeatureLayer(m_value, enumLayer, Nothing)
                            inLocal = (NativeMethods.CheckExtensionAndWorkspace(enumLayer))
                            If Not inLocal Then
                                gpMessages.ReplaceError(i, 2, Parameter.DisplayName & ResourceLoader.LORBEVANString(191400)) ' must be from a geodatabase.
                                Exit For
                            End If
                        End If
                    ElseIf i = 1 Then
                        'this is the output feature class - check to see that it's name is valid and absolute path
                        strValue = m_value.GetAsText
                        inLocal = strValue.Contains(".lyr")
                        If inLocal Then
                            strValue = PathNormalizer.GetPath(strValue)
                        End If

                        ' GetWorkspaceExtension classifies the output path; an empty result skips
                        ' all schema work for the output.
                        Dim path1 As String = FieldHelper.GetWorkspaceExtension(strValue)

                        If Not (path1 = String.Empty) Then
                            Dim param As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim gpval As IGPValue = m_gpUtilities.UnpackGPValue(param)
                            ' The input is decoded again from paramvalues(0) as a DE table because
                            ' the output fields are derived from the input's fields; if it cannot
                            ' be decoded the loop ends with the output left as it was.
                            Dim inputTable As IDETable = m_gpUtilities.DecodeDETable(gpval)

                            If inputTable Is Nothing Then
                                Exit For
                            End If

                            Dim InputClass As IDEFeatureClass = inputTable
                            Dim inFields As IFieldsEdit = inputTable.Fields
                            ' The input's fields are cloned so fields added below never alter the
                            ' input's own schema.
                            Dim inClone As IClone = inFields
                            Dim outFields As IFieldsEdit = inClone.Clone()

                            Dim newfields As IFields = Nothing

                            ' Three cases: "memory" calls Concatenate with a second argument of
                            ' Nothing, ".shp" or "shapefile" calls the one-argument form after the
                            ' shapefile check, and any other result (for example a folder path) is
                            ' rejected as an invalid workspace.
                            If path1 = "memory" Then
                                newfields = FieldHelper.Concatenate(CType(outFields, IFields), Nothing)
                            ElseIf path1 = ".shp" Or path1 = "shapefile" Then
                                Dim isValidShapefile As Boolean = True
                                ' An error is raised only when FieldHelper.Shapefile returns True
                                ' and also sets isValidShapefile, passed by reference, to False.
                                If FieldHelper.Shapefile(strValue, isValidShapefile) Then
                                    If Not isValidShapefile Then
                                        gpMessages.ReplaceError(i, 2, Parameter.DisplayName & ResourceLoader.LORBEVANString(155214)) ' is not a valid Shapefile.
                                        Exit For
                                    End If
                                End If
                                newfields = FieldHelper.Concatenate(CType(outFields, IFields))
                            Else
                                gpMessages.ReplaceError(i, 2, Parameter.DisplayName & ResourceLoader.LORBEVANString(155366)) ' is not a valid workspace.
                                Exit For
                            End If

                            ' When Concatenate returns Nothing the cloned input fields are kept
                            ' unchanged.
                            If Not (newfields Is Nothing) Then
                                outFields = CType(newfields, IFieldsEdit)
                            End If

                            ' The integer field is added only when absent, so running Validate
                            ' repeatedly on the same value does not add a duplicate.
                            Dim fieldIndex As Long = outFields.FindField(ResourceLoader.LORBEVANString(64580))
                            If fieldIndex = -1 Then
                                Dim pFields As IFieldEdit = New Field
                                pFields.Name = ResourceLoader.LORBEVANString(64580)
                                pFields.Type = esriFieldType.esriFieldTypeInteger
                                outFields.AddField(pFields)
                            End If

                            ' The double field follows the same add-if-missing rule as the integer
                            ' field above.
                            fieldIndex = outFields.FindField(ResourceLoader.LORBEVANString(126999))
                            If fieldIndex = -1 Then
                                Dim pFields As IFieldEdit = New Field
                                pFields.Name = ResourceLoader.LORBEVANString(126999)
                                pFields.Type = esriFieldType.esriFieldTypeDouble
                                outFields.AddField(pFields)
                            End If

                            ' The output value is cloned, given a point shape and the new
                            ' fields, then packed back so the caller sees the updated schema.
                            Dim tClone As IClone = m_value
                            ' The output value is cloned rather than edited in place, leaving
                            ' m_value untouched.
                            Dim outputValue As IGPValue = CType(tClone.Clone(), IGPValue)
                            Dim outputFClass As IDEFeatureClass = CType(outputValue, IDEFeatureClass)
                            ' The shape type is forced to point whatever geometry the input has.
                            outputFClass.ShapeType = esriGeometryType.esriGeometryPoint
                            Dim outputTable As IDETable = CType(outputFClass, IDETable)
                            outputTable.Fields = CType(outFields, IFields)

                            outputValue = CType(outputTable, IGPValue)

                            ' pValue is the element of paramvalues itself, so packing into it is
                            ' what makes the new schema visible to the caller.
                            m_gpUtilities.PackGPValue(outputValue, pValue)
                        End If

                    ElseIf i = 2 Then
                        'this is the spacing value, we dont need to do anything unless we want to make sure it is a positive #
                    ElseIf i = 3 Then
                    End If
                End If
            Next

            Return gpMessages
        Catch
            ' Any exception collapses into one error wrapping Err.Description between two resource
            ' strings; messages already gathered are returned with it.
            gpMessages.AddError(2, ResourceLoader.LORBEVANString(153516) & Err.Description & ResourceLoader.LORBEVANString(153523))
            Return gpMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads runtime values by position, checks the output and key, replaces an existing output
    ''' when overwrite is on, and creates the points; every failure is reported through message
    ''' rather than thrown.
    ''' </summary>
    Public Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        ' Records whether the opening status message was sent, so the Catch block sends the
        ' closing one only in that case.
        Dim bProgressOpen As Boolean = False
        Try
            ' Execute works on the values passed in, not on the definitions cached by Validate.
            Dim m_parameters As IArray = paramvalues
            Dim Parameter As IGPParameter = CType(m_parameters.Element(0), IGPParameter)
            ' A value may arrive as a variable, so it is unpacked before use; the same pattern
            ' repeats for every parameter.
            m_value = Parameter.Value

            'Get the input feature layer
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If

            Dim enumLayer As IFeatureClass = Nothing
            ' The input layer is decoded to the IFeatureClass handed to the interpolator.
            m_gpUtilities.DecodeFeatureLayer(m_value, enumLayer, Nothing)

            Parameter = CType(m_parameters.Element(1), IGPParameter)
            m_value = Parameter.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If

            ' The output's text is used both as the destination name for the interpolator and in
            ' user messages.
            Dim DestinationTableName As String = m_value.GetAsText

            Dim envir As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            Dim pOutVal As IGPValue = Nothing
            ' If the output exists and OverwriteOutput is on, it is kept in pOutVal for deletion
            ' later; otherwise an error is added and Execute stops before anything changes.
            If m_gpUtilities.Exists(m_value) Then
                Dim bOverwrite As Boolean = envir.OverwriteOutput

                If bOverwrite Then
                    pOutVal = m_value
                Else
                    message.AddError(2, DestinationTableName & ResourceLoader.LORBEVANString(153605)) 'Output table already exists.
                    Exit Sub
                End If
            End If

            Parameter = CType(m_parameters.Element(2), IGPParameter)
            m_value = Parameter.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            ' CDbl parses with the current culture; text that is not numeric throws and is
            ' reported by the Catch block.
            Dim spacingValue As Double = CDbl(m_value.GetAsText)

            Parameter = CType(m_parameters.Element(3), IGPParameter)
            m_value = Parameter.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim distanceValue As Double = CDbl(m_value.GetAsText)

            Parameter = CType(m_parameters.Element(4), IGPParameter)
            m_value = Parameter.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If

            ' A value that is not an IGPBoolean makes this cast throw, which ends up in the Catch
            ' block.
            Dim gpBoolean As IGPBoolean = CType(m_value, IGPBoolean)
            Dim bAngleLength As Boolean = gpBoolean.Value

            ' If the sum over LookupTables.Offsets differs from 10, or KeyTable rejects the key,
            ' ShowWebPage is called and Execute returns without adding an error message.
            If ((2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10) Then
                Dim gpErrMsg As Boolean = NativeMethods.ShowWebPage("")
                Exit Sub
            Else
                If Not KeyTable.CheckKey(KeyTable.GetKey()) Then
                    NativeMethods.ShowWebPage("")
                    Exit Sub
                End If
            End If

            ' Deletion happens only after the key checks pass, so a failed check leaves an
            ' existing output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(DestinationTableName & ResourceLoader.LORBEVANString(153542)) 'OutputTable already exists and TOOLS Overwrite is on. Overwriting existing table.
                m_gpUtilities.Delete(pOutVal)
            End If

            ' SL stays empty and is only appended to the failure message below.
            Dim SL As String = String.Empty
            Dim SLR As String = ResourceLoader.LORBEVANString(13497)
            Dim sMOn As String = ResourceLoader.LORBEVANString(54010)
            Dim sBlank As String
            Dim sMOff As Boolean = True
            ' Opens the status display; every later path sends the 54036 message with False to
            ' close it.
            DialogHelper.SendETMessage(sMOn, SLR, sMOff)
            bProgressOpen = True

            ' A result of Nothing is how the interpolator signals failure.
            Dim outTable As IFeatureClass = Interpolator.CreatePointsOnContourLines(enumLayer, DestinationTableName, spacingValue, distanceValue, bAngleLength)

            ' On failure an error is added, then a status message and the closing message are sent
            ' before returning.
            If outTable Is Nothing Then
                message.AddError(2, ResourceLoader.LORBEVANString(153836) & SLR & SL)
                sMOn = ResourceLoader.LORBEVANString(54021)
                sMOff = True
                DialogHelper.SendETMessage(sMOn, SLR, sMOff)
                sMOn = ResourceLoader.LORBEVANString(54036)
                sBlank = ""
                sMOff = False
                DialogHelper.SendETMessage(sMOn, sBlank, sMOff)
                Exit Sub
            End If

            ' On success a status message and then the closing message are sent, in the same order
            ' as the failure path.
            sMOn = ResourceLoader.LORBEVANString(54127)
            sMOff = True
            DialogHelper.SendETMessage(sMOn, SLR, sMOff)
            sMOn = ResourceLoader.LORBEVANString(54036)
            sBlank = ""
            sMOff = False
            DialogHelper.SendETMessage(sMOn, sBlank, sMOff)
        Catch
            ' Exceptions are reported as errors; the closing status message is sent when the start
            ' message was.
            message.AddError(2, ResourceLoader.LORBEVANString(192424) & Err.Description)
            If bProgressOpen Then DialogHelper.SendETMessage(ResourceLoader.LORBEVANString(54036), "", False)

        End Try

    End Sub

#End Region
End Class
End Namespace
