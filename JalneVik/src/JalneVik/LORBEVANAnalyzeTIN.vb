' Defines a geoprocessing tool that takes a polygon feature layer and two optional numbers, checks
' them, and writes a polygon output feature class built by Interpolator.AnalyzeTin. The
' geoprocessing framework reads ParameterInfo to build four parameters in a fixed order (input
' layer, output feature class, then the two numbers). It calls Validate as the values change and
' Execute with the final values. Validate caches the parameter definitions and, once an output
' path is entered, writes a predicted output schema back into the output value. Execute unpacks
' the values by index, fills in defaults, runs a license and key check, and then runs the analysis
' behind a wait form.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

Namespace JalneVik
''' <summary>
''' Implementing IGPToolBackground as well as IGPFunction lets the framework ask whether the tool
''' may run in the background. Validate and Execute address parameters by index, so the order set in
''' ParameterInfo is a contract for both.
''' </summary>
Public Class LORBEVANAnalyzeTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Scratch value shared by Validate and Execute. Each step overwrites it with the parameter it
    ''' is currently reading, so it carries no meaning between calls.
    ''' </summary>
    Private m_Value As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions from ParameterInfo, built on the first Validate and reused
    ''' by later Validate calls on the same instance.
    ''' </summary>
    Private m_Parameters As IArray
    Private m_GPUtilities As IGPUtilities = New GPUtilitiesClass

#Region "IGPFuntion Members"
    ''' <summary>
    ''' The setter discards any assigned value, so the flag reported to the framework comes only
    ''' from NativeMethods.GetBackgroundFlag on each read.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            CanRunInBackground = NativeMethods.GetBackgroundFlag()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ResourceLoader.GetString(25571)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            IGPFunction_FullName = NameFactory.CreateFunctionName(67)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1003
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is the application's directory path joined directly to a resource
            ' string. Any separator must therefore come from one of those two parts.
            IGPFunction_HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ResourceLoader.GetString(191215)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = ResourceLoader.GetString(4228)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing gives the framework no custom dialog class for this tool.
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        IGPFunction_GetRenderer = Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.IsLicensed. Execute later runs its own key
        ' check before doing any work.
        IGPFunction_IsLicensed = KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds the four parameter definitions in the order that Validate and Execute index them: 0
    ''' is the input, 1 is the output, and 2 and 3 are the numbers. Any failure while building
    ''' returns Nothing instead of a partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pIParameters As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                'Input polygon features
                Dim pITINFCDomain As IGPFeatureClassDomain
                Dim pITinLyr As IGPParameterEdit3 = New GPParameterClass
                ' The domain accepts only polygon feature classes, so the input parameter can be
                ' only a polygon layer.
                pITINFCDomain = New GPFeatureClassDomainClass : pITINFCDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pITinLyr.DataType = New GPFeatureLayerTypeClass

                pITinLyr.Domain = pITINFCDomain
                pITinLyr.Value = New GPFeatureLayer
                pITinLyr.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pITinLyr.DisplayName = ResourceLoader.GetString(153949)
                pITinLyr.Name = ResourceLoader.GetString(153976)
                pITinLyr.Enabled = True : pITinLyr.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pIParameters.Add(pITinLyr)

                'Output feature class
                pITinLyr = New GPParameterClass : pITinLyr.DataType = New DEFeatureClassTypeClass
                ' Output parameter: Validate later replaces this value's field list and shape
                ' type, and Execute reads its text as the output path.
                pITinLyr.Value = New DEFeatureClassClass
                pITinLyr.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pITinLyr.DisplayName = ResourceLoader.GetString(154003)
                pITinLyr.Enabled = True : pITinLyr.Name = ResourceLoader.GetString(154044)
                pITinLyr.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pIParameters.Add(pITinLyr)

                pITinLyr = New GPParameterClass : pITinLyr.DataType = New GPDoubleType
                pITinLyr.Value = New GPDouble : pITinLyr.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pITinLyr.DisplayName = ResourceLoader.GetString(191254)
                pITinLyr.Enabled = True : pITinLyr.Name = ResourceLoader.GetString(191299)
                pITinLyr.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Optional number: an empty value passes the domain, and any value must lie from 0
                ' to 360, both ends inclusive. Execute uses 315 when it is empty or not numeric.
                Dim pJnNullCheckDomain As IGPNumericDomain = New GPNumericDomainClass()
                pJnNullCheckDomain.AllowEmpty = True : pJnNullCheckDomain.LowLimit = 0.0 : pJnNullCheckDomain.LowLimitInclusive = True
                pJnNullCheckDomain.SetHighLimit(True, 360.0)
                pITinLyr.Domain = pJnNullCheckDomain : pIParameters.Add(pITinLyr)

                pITinLyr = New GPParameterClass : pITinLyr.DataType = New GPDoubleType
                pITinLyr.Value = New GPDouble : pITinLyr.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pITinLyr.DisplayName = ResourceLoader.GetString(191326)
                pITinLyr.Enabled = True : pITinLyr.Name = ResourceLoader.GetString(191371)
                pITinLyr.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Optional number limited to 0 through 90 inclusive, with empty allowed. Execute
                ' falls back to 45 in the same way.
                Dim pJnVerNullCheckDomain As IGPNumericDomain = New GPNumericDomainClass
                pJnVerNullCheckDomain.AllowEmpty = True : pJnVerNullCheckDomain.LowLimit = 0.0 : pJnVerNullCheckDomain.LowLimitInclusive = True
                pJnVerNullCheckDomain.SetHighLimit(True, 90.0)
                pITinLyr.Domain = pJnVerNullCheckDomain
                pIParameters.Add(pITinLyr)


                IGPFunction_ParameterInfo = pIParameters
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Runs the standard checks first and then adds two tool-specific checks: the input layer must
    ''' resolve to an existing feature class, and a non-empty output path gets a predicted schema.
    ''' Every early Exit For stops the loop, so parameters after the failing one are left with only
    ''' their standard messages. Any exception becomes a single error added to the messages already
    ''' gathered.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim intID As Integer
        Dim pIBaseFC As IFeatureClass = Nothing
        Dim pIGPMsg As IGPMessage
        Dim pIgpMessages2 As IGPMessages = New GPMessagesClass : Dim pIgpParam As IGPParameter
        Dim pSRandElev As IGPParameter, pSRandElevValue As IGPValue, pBackgroundProcessString As String = String.Empty
        Try
            NativeMethods.InitializeValidation()
            ' Parameter definitions are built once and cached. Execute reads the run values from a
            ' local array, so a later Validate on this instance still compares against these.
            If m_Parameters Is Nothing Then m_Parameters = IGPFunction_ParameterInfo
            ' InternalValidate checks each value against its definition and domain and returns one
            ' message per parameter. The loop reads these by the same index.
            pIgpMessages2 = m_GPUtilities.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)
            For intID = 0 To m_Parameters.Count - 1
                pIgpParam = m_Parameters.Element(intID) : pSRandElev = paramvalues.Element(intID)
                ' The raw value is unpacked first, so a parameter bound to a variable is checked
                ' by its underlying value.
                m_Value = m_GPUtilities.UnpackGPValue(pSRandElev) : pIGPMsg = pIgpMessages2.GetMessage(intID)
                If Not m_Value.IsEmpty Then
                    If intID = 0 Then
                        If m_GPUtilities.Exists(m_Value) Then
                            pBackgroundProcessString = m_Value.GetAsText
                            If pBackgroundProcessString.Contains(ResourceLoader.GetString(53818)) Then
                                pBackgroundProcessString = PathNormalizer.Normalize(pBackgroundProcessString)
                            End If
                            ' A layer that exists but cannot be decoded to an existing feature
                            ' class replaces the standard message for parameter 0 with an error,
                            ' and checking stops there.
                            m_GPUtilities.DecodeFeatureLayer(m_Value, pIBaseFC, Nothing) : If NativeMethods.FeatureClassExists(pIBaseFC) = False Then pIgpMessages2.ReplaceError(intID, 2, pIgpParam.DisplayName & ResourceLoader.GetString(191400)) : Exit For
                        End If
                    ElseIf intID = 1 Then
                        Dim pUserInput As String = m_Value.GetAsText
                        If pUserInput.Contains(ResourceLoader.GetString(53818)) Then pUserInput = PathNormalizer.Normalize(pUserInput)
                        ' GetFilterType classifies the output path. An empty result means no
                        ' schema is predicted, and the output value is left as the user entered
                        ' it.
                        Dim pValidate As String = FieldHelper.GetFilterType(pUserInput)
                        If Not pValidate = String.Empty Then
                            Dim pInputParam As IGPParameter = paramvalues.Element(0)
                            pSRandElevValue = m_GPUtilities.UnpackGPValue(pInputParam)
                            Dim pInputDETable As IDETable = m_GPUtilities.DecodeDETable(pSRandElevValue)
                            ' When the input cannot be decoded as a table, the loop ends without
                            ' adding an error and without building a schema.
                            If pInputDETable Is Nothing Then Exit For
                            Dim pFeat As IDEFeatureClass = pInputDETable
                            ' The input's fields are cloned, so the edits below change only the
                            ' predicted output schema and never the input's own field list.
                            Dim pFieldsEdit As IFieldsEdit = pInputDETable.Fields, pClone As IClone = pFieldsEdit, pGPCloneFields As IFieldsEdit = pClone.Clone
                            Dim pNewOutShapeFields As IFields = Nothing
                            If pValidate = ResourceLoader.GetString(62093) Then
                                ' For this filter type, null fields are removed from the clone
                                ' before the result fields are added.
                                pNewOutShapeFields = FieldHelper.RemoveNullFields(CType(pGPCloneFields, IFields), Nothing)
                            ElseIf pValidate = ResourceLoader.GetString(66182) Or pValidate = ResourceLoader.GetString(62112) Then
                                Dim pFlagFieldExist As Boolean = True
                                ' For the other two accepted types, an error is raised only when
                                ' CheckPolygonFields returns True and sets the existence flag to
                                ' False. The flag starts as True, so a call that leaves it
                                ' unchanged raises no error.
                                If FieldHelper.CheckPolygonFields(pUserInput, pFlagFieldExist) Then
                                    If pFlagFieldExist = False Then
                                        pIgpMessages2.ReplaceError(intID, 2, pIgpParam.DisplayName & ResourceLoader.GetString(155214)) : Exit For
                                    End If
                                End If
                                pNewOutShapeFields = FieldHelper.RemoveFlagFields(CType(pGPCloneFields, IFields)) 'Remove the flag fields from the old fields
                            Else
                                ' Any other non-empty filter type is rejected as an error on the
                                ' output parameter.
                                pIgpMessages2.ReplaceError(intID, 2, pIgpParam.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If
                            ' A Nothing result from either removal step keeps the unfiltered clone
                            ' instead of clearing the field list.
                            If Not pNewOutShapeFields Is Nothing Then pGPCloneFields = pNewOutShapeFields
                            ' Each of the following blocks adds a result field only when FindField
                            ' returns -1, so a name already in the input is not duplicated. Seven
                            ' fields can be added: one integer and six doubles. For example, an
                            ' input that already has the integer field gains only the six doubles.
                            Dim pFieldPosition As Long = pGPCloneFields.FindField(ResourceLoader.GetString(64580))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(64580) : pField.Type_2 = esriFieldType.esriFieldTypeInteger
                                pGPCloneFields.AddField(pField)
                            End If
                            pFieldPosition = pGPCloneFields.FindField(ResourceLoader.GetString(125907))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(125907) : pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pGPCloneFields.AddField(pField)
                            End If
                            pFieldPosition = pGPCloneFields.FindField(ResourceLoader.GetString(125924))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(125924) : pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pGPCloneFields.AddField(pField)
                            End If
                            pFieldPosition = pGPCloneFields.FindField(ResourceLoader.GetString(125941))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(125941) : pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pGPCloneFields.AddField(pField)
                            End If
                            pFieldPosition = pGPCloneFields.FindField(ResourceLoader.GetString(96161))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(96161) : pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pGPCloneFields.AddField(pField)
                            End If
                            pFieldPosition = pGPCloneFields.FindField(ResourceLoader.GetString(126019))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(126019) : pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pGPCloneFields.AddField(pField)
                            End If
                            pFieldPosition = pGPCloneFields.FindField(ResourceLoader.GetString(126055))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(126055) : pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pGPCloneFields.AddField(pField)
                            End If
                            pFieldPosition = pGPCloneFields.FindField(ResourceLoader.GetString(126070))
                            If pFieldPosition = -1 Then
                                Dim pField As IFieldEdit = New Field : pField.Name = ResourceLoader.GetString(126070) : pField.Type_2 = esriFieldType.esriFieldTypeDouble
                                pGPCloneFields.AddField(pField)
                            End If
                            ' The output value is cloned before it is changed. The shape type is
                            ' forced to polygon and the predicted fields are set on the clone.
                            Dim pOutGPClone As IClone = m_Value, pGPInput As IGPValue = pOutGPClone.Clone

                            Dim pOutN As IDEFeatureClass = pGPInput
                            pOutN.ShapeType = esriGeometryType.esriGeometryPolygon
                            Dim pOutput As IDETable = pOutN : pOutput.Fields = pGPCloneFields
                            ' Packing the changed clone back into paramvalues element 1 is what
                            ' lets the framework show the predicted output schema.
                            pGPInput = pOutput : m_GPUtilities.PackGPValue(pGPInput, pSRandElev)
                        End If
                    End If
                End If
            Next
            IGPFunction_Validate = pIgpMessages2
        Catch
            ' The exception text is wrapped between two resource strings and added as an error,
            ' alongside any messages already in the list.
            pIgpMessages2.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            IGPFunction_Validate = pIgpMessages2
        End Try
    End Function

    ''' <summary>
    ''' Reads each parameter by index and unpacks variables before use. Nothing is deleted or
    ''' created until the output check and the license and key check have passed. Failures in the
    ''' output check or the analysis add a geoprocessing error, while a failed key check only shows
    ''' a message box.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pSRInputPara, pSurfaceMainParaAngle, pSurfaceExagge As IGPParameter, pISRFC As IFeatureClass = Nothing, pExaggerate As Double, pJnDegree As Double
        Dim pISfOutFC As IFeatureClass, pIZMap As IFeatureClass = Nothing
        Dim bWaitFormShown As Boolean = False
        Try
            ' This local array hides the cached field, so Execute works only from the run values
            ' and leaves the definitions used by Validate untouched.
            Dim m_Parameters As IArray = paramvalues
            pSRInputPara = m_Parameters.Element(0) : m_Value = pSRInputPara.Value
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            ' DecodeFeatureLayer fills pISRFC by reference, and that feature class is what
            ' AnalyzeTin later reads.
            m_GPUtilities.DecodeFeatureLayer(m_Value, pISRFC, Nothing)


            pSRInputPara = m_Parameters.Element(1) : m_Value = pSRInputPara.Value
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            ' The output is passed to AnalyzeTin as this text path, not as a value object.
            Dim SzOutputFC As String = m_Value.GetAsText
            Dim pGPEnvironmentSettings As IGeoProcessorSettings = envMgr
            ' When overwrite is on, the existing output is deleted with a warning once the checks
            ' below have passed. Otherwise the run stops with an error before any work.
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only recorded here. Deleting it waits until after the key
            ' check, so a run that stops there leaves the old output in place.
            If m_GPUtilities.Exists(m_Value) Then
                If pGPEnvironmentSettings.OverwriteOutput Then
                    pOutVal = m_Value
                Else
                    message.AddError(2, SzOutputFC & ResourceLoader.GetString(153605)) : Exit Sub
                End If
            End If

            ' Empty or non-numeric text gives 315. Numeric text such as "120" is converted
            ' implicitly and gives 120.0.
            pSurfaceMainParaAngle = m_Parameters.Element(2) : m_Value = pSurfaceMainParaAngle.Value
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            If Not m_Value.IsEmpty Then
                If IsNumeric(m_Value.GetAsText) Then
                    pExaggerate = m_Value.GetAsText
                Else
                    pExaggerate = 315
                End If
            Else
                pExaggerate = 315
            End If

            ' The same rule with a default of 45: "30" gives 30.0, and an empty value or "abc"
            ' gives 45.
            pSurfaceExagge = m_Parameters.Element(3) : m_Value = pSurfaceExagge.Value
            If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
            If Not m_Value.IsEmpty Then
                If IsNumeric(m_Value.GetAsText) Then
                    pJnDegree = m_Value.GetAsText
                Else
                    pJnDegree = 45
                End If
            Else
                pJnDegree = 45
            End If

            ' Both checks must pass before any analysis runs. A failure only shows a message box
            ' and leaves, so no geoprocessing error is added. An existing output is deleted only
            ' after both have passed.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148)) : Exit Sub
            Else
                ' The key check runs only when the table sum above matches, and either failure
                ' shows the same resource message.
                If KeyTable.ValidateKey(KeyTable.GetKey()) = False Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148)) : Exit Sub
                End If
            End If

            If pOutVal IsNot Nothing Then
                ' The warning is added before the delete, so it appears even if the delete then
                ' throws into the Catch.
                message.AddWarning(SzOutputFC & ResourceLoader.GetString(153542)) : m_GPUtilities.Delete(pOutVal)
            End If

            Dim pBackgroundProcessString As String = String.Empty : Dim pGradTitle As String = ResourceLoader.GetString(13497)

            DialogHelper.ShowWaitForm(ResourceLoader.GetString(54010), pGradTitle, True)
            ' Recording that the wait form is up lets the Catch send its closing call only when
            ' the form was actually shown.
            bWaitFormShown = True

            ' The two numbers are passed as read, and the remaining flags and arguments are fixed
            ' for every run of this tool.
            pISfOutFC = Interpolator.AnalyzeTin(pISRFC, SzOutputFC, True, True, True, True, pExaggerate, pJnDegree, True, Nothing, False)

            If pISfOutFC Is Nothing Then
                ' A Nothing result counts as failure: an error is added, the wait form gets a
                ' final status message, and then the same call with an empty title and False that
                ' the Catch uses is made.
                message.AddError(2, ResourceLoader.GetString(153836) & pGradTitle & pBackgroundProcessString) : DialogHelper.ShowWaitForm(ResourceLoader.GetString(54021), pGradTitle, True) : DialogHelper.ShowWaitForm(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' On success, the wait form shows a completion message before the same closing call is
            ' made.
            DialogHelper.ShowWaitForm(ResourceLoader.GetString(54127), pGradTitle, True) : DialogHelper.ShowWaitForm(ResourceLoader.GetString(54036), "", False)
        Catch
            ' Any exception, including one from the delete or from AnalyzeTin, adds an error with
            ' its description.
            message.AddError(2, ResourceLoader.GetString(191439) & Err.Description)
            If bWaitFormShown Then DialogHelper.ShowWaitForm(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

#End Region
End Class
End Namespace
