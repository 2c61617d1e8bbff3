' Exposes a geoprocessing tool that smooths the polyline features of an input layer into a new
' feature class. ParameterInfo defines five parameters in a fixed order, and Validate and Execute
' address them only by index 0 to 4, so reordering one means updating all three. Validate runs the
' shared validation and then derives the output schema from the input's fields. Execute reads the
' values and applies the overwrite setting and license checks. It then calls
' FeatureClassBuilder.SmoothFeatureClass between dialog filing entries. The pGPOutFeatureClassName
' field serves as scratch for every parameter value, not only the output name.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App


Namespace JalneVik
    ''' <summary>
    ''' Implements IGPFunction for the tool contract and IGPToolBackground so the host can ask
    ''' whether the tool may run in a background process.
    ''' </summary>
    Public Class LORBEVANSmoothTSpline
        Implements IGPFunction
        Implements IGPToolBackground
        'Private variables
        Private pGPOutFeatureClassName As IGPValue
        ''' <summary>
        ''' Parameter definitions are cached here by the first Validate call and reused by later
        ''' calls, so ParameterInfo is built only once per instance.
        ''' </summary>
        Private pArrParameters As IArray
        ''' <summary>
        ''' A single GPUtilities instance is created in the constructor and shared by Validate and
        ''' Execute for unpacking, existence checks, decoding and deletion.
        ''' </summary>
        Private pGPUtilities As GPUtilities

        'Constructors
        Sub New()
            pGPUtilities = New GPUtilities
        End Sub
        'Properties

        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                ' The answer comes from NativeMethods, and the empty setter below ignores any
                ' value the host assigns.
                Return NativeMethods.CanRunInBackground()
            End Get

            Set(ByVal value As Boolean)
            End Set
        End Property
        Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return ResourceLoader.GetString(10360)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
            Get
                Return NameFactory.GetFXNameFromIndex(6)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1115
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
            Get
                Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(188093)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
            Get
                Return ResourceLoader.GetString(2243)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' The tool reports as licensed only when KeyTable confirms the 3D license, independent
            ' of the extension-code check done later in Execute.
            Return KeyTable.Is3DLicensed()
        End Function

        Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo

            Get
                ' If building any parameter throws, the whole property returns Nothing rather than
                ' a partial array.
                Try
                    'step 1
                    Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim pGPParam As IGPParameterEdit = New GPParameter
                    With pGPParam
                        'step 1
                        Dim pDomainFeatureClass As IGPFeatureClassDomain = New GPFeatureClassDomain
                        ' Only polyline layers are accepted as input, which matches the polyline
                        ' shape type forced on the output schema in Validate.
                        pDomainFeatureClass.AddType(esriGeometryType.esriGeometryPolyline)
                        .DataType = New GPFeatureLayerType
                        .Domain = pDomainFeatureClass
                        .Value = New GPFeatureLayer
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceLoader.GetString(153949)
                        .Name = ResourceLoader.GetString(153976)
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                        ' Index 0 is the input layer, which Execute decodes into a feature class
                        ' and query filter.
                        pParamArray.Add(pGPParam)
                    End With

                    'step 2
                    pGPParam = New GPParameter
                    With pGPParam
                        .DataType = New DEFeatureClassType
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = ResourceLoader.GetString(154003)
                        .Name = ResourceLoader.GetString(154044)
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                        ' Index 1 is the output feature class, whose schema Validate rewrites and
                        ' whose existence Execute checks against the overwrite setting.
                        pParamArray.Add(pGPParam)
                    End With

                    'step 3
                    pGPParam = New GPParameter
                    With pGPParam
                        .DataType = New GPLongType
                        .Value = New GPLong
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceLoader.GetString(185062)
                        .Enabled = True
                        .Name = ResourceLoader.GetString(185103)
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                        Dim pDomainPerp As IGPNumericDomain = New GPNumericDomain
                        pDomainPerp.AllowEmpty = False
                        pDomainPerp.LowLimit = 2
                        pDomainPerp.LowLimitInclusive = True
                        ' Inclusive limits make 2 and 20 both valid, so the tolerance read in
                        ' Execute fits comfortably in a Short.
                        pDomainPerp.SetHighLimit(True, 20)
                        .Domain = pDomainPerp

                        pParamArray.Add(pGPParam)
                    End With
                    'step 4
                    pGPParam = New GPParameter
                    With pGPParam
                        .DataType = New GPLongType
                        .Value = New GPLong
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceLoader.GetString(185124)
                        .Enabled = True
                        .Name = ResourceLoader.GetString(185159)
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                        Dim pDomainAngles As IGPNumericDomain = New GPNumericDomain
                        pDomainAngles.AllowEmpty = False
                        pDomainAngles.LowLimit = 3
                        pDomainAngles.LowLimitInclusive = True
                        ' Accepted angle values run from 3 to 10 inclusive; for example 11 is
                        ' rejected by the shared validation before Execute runs.
                        pDomainAngles.SetHighLimit(True, 10)
                        .Domain = pDomainAngles

                        pParamArray.Add(pGPParam)
                    End With

                    'Step 5
                    pGPParam = New GPParameter
                    With pGPParam
                        .DataType = New GPStringType
                        .Value = New GPString
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceLoader.GetString(187947)
                        .Enabled = True
                        .Name = ResourceLoader.GetString(187976)
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                        Dim pDomainPreserve As IGPCodedValueDomain = New GPCodedValueDomain
                        ' Each coded value uses the same resource string as both code and display
                        ' text. Execute compares the chosen text with the first code to set its
                        ' boolean option.
                        pDomainPreserve.AddStringCode(ResourceLoader.GetString(60130), ResourceLoader.GetString(60130))
                        pDomainPreserve.AddStringCode(ResourceLoader.GetString(60145), ResourceLoader.GetString(60145))
                        .Domain = pDomainPreserve

                        pParamArray.Add(pGPParam)
                    End With

                    Return pParamArray
                Catch
                    Return Nothing
                End Try

            End Get
        End Property

        ''' <summary>
        ''' Validate is called repeatedly while parameters are edited. When updateValues is set, the
        ''' packed output value at index 1 is replaced with one that carries the derived schema.
        ''' </summary>
        Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim pMessages As IGPMessages = New GPMessages
            Try
                ' The license check runs inside the Try, so a thrown failure becomes a single
                ' error message through the Catch below.
                NativeMethods.CheckLicense()
                Dim pExistingGPParam, pInputGPParam As IGPParameter
                'Check to see if our array has been set up
                If pArrParameters Is Nothing Then
                    pArrParameters = IGPFunction_ParameterInfo
                End If

                'Call the sink to actually validate the messages
                'Do all that nifty stuff that other validate occurances have done for us
                pMessages = pGPUtilities.InternalValidate(pArrParameters, paramvalues, updateValues, True, envMgr)

                'Set up an Out Feature class variable to validate the output name
                Dim iCount As Integer
                Dim pOutFeatures As IGPMessage

                For iCount = 0 To pArrParameters.Count - 1
                    'Do some point by point validation of the paramters passed in
                    pExistingGPParam = pArrParameters.Element(iCount)
                    ' Cached definitions and incoming values are paired by position, which assumes
                    ' paramvalues holds the same five entries in the same order.
                    pInputGPParam = paramvalues.Element(iCount)
                    pGPOutFeatureClassName = pGPUtilities.UnpackGPValue(pInputGPParam)
                    pOutFeatures = pMessages.GetMessage(iCount)
                    'Do the feature class specific check on the output
                    If Not pGPOutFeatureClassName.IsEmpty Then
                        If iCount = 0 Then
                            'Make sure we can open the Input Feature class 
                            If pGPUtilities.Exists(pGPOutFeatureClassName) Then
                                Dim strInFC As String = pGPOutFeatureClassName.GetAsText
                                If strInFC.Contains(ResourceLoader.GetString(53818)) = True Then
                                    strInFC = PathNormalizer.Normalize(strInFC)
                                End If
                            End If

                        ElseIf iCount = 1 Then 'out fc
                            Dim strOutFC As String = pGPOutFeatureClassName.GetAsText
                            If strOutFC.Contains(ResourceLoader.GetString(53818)) = True Then
                                strOutFC = PathNormalizer.Normalize(strOutFC)
                            End If


                            ' The class name derived from the output path selects which
                            ' field-adjustment branch applies below. An empty result skips schema
                            ' derivation entirely.
                            Dim strFileExistGDBFC As String = FieldHelper.GetClassNameFromFullyQualifiedName(strOutFC)
                            If Not strFileExistGDBFC = String.Empty Then
                                Dim pInputVariableObject As IGPValue
                                Dim pFirstGPParam As IGPParameter
                                pFirstGPParam = paramvalues.Element(0)
                                pInputVariableObject = pGPUtilities.UnpackGPValue(pFirstGPParam)
                                Dim pInDsetFC As IDETable

                                ' The input layer at index 0 supplies the field list for the
                                ' output. If it cannot be decoded as a table, the messages are
                                ' returned as they stand and the output keeps no derived schema.
                                pInDsetFC = pGPUtilities.DecodeDETable(pInputVariableObject)

                                If pInDsetFC Is Nothing Then
                                    Return pMessages
                                End If

                                Dim pDeFeatureClass As IDEFeatureClass = DirectCast(pInDsetFC, IDEFeatureClass)
                                Dim pFieldsEdit As IFieldsEdit = pInDsetFC.Fields
                                ' The fields are cloned so that edits for the output schema, such
                                ' as the added key field, never touch the input dataset's field
                                ' collection.
                                Dim pClone As IClone = pFieldsEdit
                                Dim pFieldsEditClone As IFieldsEdit = pClone.Clone

                                Dim pGDBFieldsColl As IFields = Nothing
                                Dim pFieldsColl As IFields
                                ' Outputs matching the first class name have subtypes and domains
                                ' adjusted. The next two class names get a plain clone after an
                                ' SDE permission check. Any other output location is reported as
                                ' an error on the output parameter.
                                If strFileExistGDBFC = ResourceLoader.GetString(62093) Then
                                    pFieldsColl = pFieldsEditClone
                                    Dim pFCTypeDic As Dictionary(Of String, String) = Nothing
                                    pGDBFieldsColl = FieldHelper.ModifySubtypeFieldDomain(pFieldsColl, pFCTypeDic)
                                ElseIf strFileExistGDBFC = ResourceLoader.GetString(66182) Or strFileExistGDBFC = ResourceLoader.GetString(62112) Then
                                    Dim bIsValidSDEGPGeoOp As Boolean = True
                                    ' The helper reports in two ways. Its return value says
                                    ' whether the check could be made, and bIsValidSDEGPGeoOp says
                                    ' whether the operation is allowed, so an error is raised only
                                    ' when the check succeeded and returned False.
                                    If FieldHelper.IsSDEGeoProcessingOpAllowed(strOutFC, bIsValidSDEGPGeoOp) Then
                                        If Not bIsValidSDEGPGeoOp Then
                                            pMessages.ReplaceError(iCount, 2, pExistingGPParam.DisplayName & ResourceLoader.GetString(155214))
                                            Return pMessages
                                        End If
                                    End If
                                    pFieldsColl = pFieldsEditClone
                                    pGDBFieldsColl = FieldHelper.GetClonedFieldsColl(pFieldsColl)
                                Else
                                    pMessages.ReplaceError(iCount, 2, pExistingGPParam.DisplayName & ResourceLoader.GetString(155366))
                                    Return pMessages
                                End If

                                ' If the branch helper produced no collection, the unmodified
                                ' field clone is kept as the output schema.
                                If Not pGDBFieldsColl Is Nothing Then
                                    pFieldsEditClone = pGDBFieldsColl
                                End If

                                ' FindField returns -1 when the name is absent. The integer key
                                ' field is then appended, so the output always carries it even
                                ' when the input lacks it.
                                Dim iKeyIdx As Long = pFieldsEditClone.FindField(ResourceLoader.GetString(64580))
                                If iKeyIdx = -1 Then
                                    Dim pKeyField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                    pKeyField.Name_2 = ResourceLoader.GetString(64580)
                                    pKeyField.Type_2 = esriFieldType.esriFieldTypeInteger
                                    pFieldsEditClone.AddField(pKeyField)
                                End If

                                ' The output value is cloned before it is changed, so the value
                                ' held in the original parameter object is not altered in place.
                                pClone = pGPOutFeatureClassName
                                Dim pUnknownCoClasspVar As IGPValue = pClone.Clone

                                Dim m_paramgeom As IDEFeatureClass = DirectCast(pUnknownCoClasspVar, IDEFeatureClass)
                                ' The shape type is forced to polyline regardless of the input
                                ' layer's declared type, consistent with the smoothing output.
                                m_paramgeom.ShapeType = esriGeometryType.esriGeometryPolyline

                                pInDsetFC = DirectCast(m_paramgeom, IDETable)

                                pInDsetFC.Fields = pFieldsEditClone
                                pUnknownCoClasspVar = DirectCast(pInDsetFC, IGPValue)

                                ' Packing the modified clone back into the incoming parameter lets
                                ' the host and downstream tools see the output's fields and shape
                                ' type before Execute runs.
                                pGPUtilities.PackGPValue(pUnknownCoClasspVar, pInputGPParam)

                            End If


                        ElseIf iCount = 2 Then
                        ElseIf iCount = 3 Then
                        ElseIf iCount = 4 Then
                        End If
                    End If
                Next
                Return pMessages
            Catch ex As Exception
                ' Any exception adds one error combining resource text with Err.Description, and
                ' the messages gathered so far are still returned.
                pMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
                Return (pMessages)
            End Try
        End Function

        ''' <summary>
        ''' Execute reads parameters in index order and converts the numeric values from text. It
        ''' checks the output against the overwrite setting before any license check and deletes an
        ''' existing output only after those checks pass.
        ''' </summary>
        Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager _
                                , ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim pFeatureClass As IFeatureClass = Nothing
            ' This tracks whether the opening filing entry has been written, so the Catch writes
            ' the closing entry only when an opening one exists.
            Dim bFilingOpen As Boolean = False
            Try
                Dim pArrParameters As IArray = paramvalues
                Dim pGPParam As IGPParameter = pArrParameters.Element(0)
                pGPOutFeatureClassName = pGPParam.Value

                'Set up an Out Feature class variable to validate the output name

                If TypeOf pGPOutFeatureClassName Is IGPVariable Then
                    'If its a variable type then unpack it
                    'This is needed by both the Exists and the TemplateLayer call
                    pGPOutFeatureClassName = pGPUtilities.UnpackGPValue(pGPOutFeatureClassName)
                End If

                Dim strOutFCName, strSimplifyOption As String
                Dim pQueryFilter As IQueryFilter = Nothing
                ' The input layer value is decoded into the feature class that is passed to the
                ' smoothing call.
                pGPUtilities.DecodeFeatureLayer(pGPOutFeatureClassName, pFeatureClass, pQueryFilter)

                'Get the Out FeatureClass
                pGPParam = pArrParameters.Element(1)
                pGPOutFeatureClassName = pGPParam.Value
                If TypeOf pGPOutFeatureClassName Is IGPVariable Then
                    pGPOutFeatureClassName = pGPUtilities.UnpackGPValue(pGPOutFeatureClassName)
                End If

                'Get the name of the featureclass to check to see if we have to overwrite this
                strOutFCName = pGPOutFeatureClassName.GetAsText
                'get the GEOPROCESSING object from the Geoprocessor object name envMgr
                Dim m_GPSettings As IGeoProcessorSettings = DirectCast(envMgr, IGeoProcessorSettings)
                'If the Output FC already exists, Check the Ovewrite output flag set in the GP environment
                'if the overwrite out put flag is not set then we need t throwan error and bail out and inform 
                'the user to set this flag
                'An existing output is deleted once the checks below have passed
                Dim pOutVal As IGPValue = Nothing
                ' An existing output is only remembered here, not deleted, so a failed license
                ' check below leaves the existing data intact.
                If pGPUtilities.Exists(pGPOutFeatureClassName) Then
                    If m_GPSettings.OverwriteOutput Then
                        pOutVal = pGPOutFeatureClassName
                    Else
                        message.AddError(2, strOutFCName & ResourceLoader.GetString(153605))
                        ' Leaving here happens before any filing entry is opened, so nothing needs
                        ' to be closed.
                        Exit Sub
                    End If
                End If

                pGPParam = pArrParameters.Element(2)
                pGPOutFeatureClassName = pGPParam.Value
                If TypeOf pGPOutFeatureClassName Is IGPVariable Then
                    pGPOutFeatureClassName = pGPUtilities.UnpackGPValue(pGPOutFeatureClassName)
                End If
                ' With Option Strict Off, the parameter's text is converted implicitly to Short. A
                ' value such as 12 becomes 12, and a non-numeric text would throw and be reported
                ' by the Catch.
                Dim iSmoothTolerance As Short = pGPOutFeatureClassName.GetAsText

                pGPParam = pArrParameters.Element(3)
                pGPOutFeatureClassName = pGPParam.Value
                If TypeOf pGPOutFeatureClassName Is IGPVariable Then
                    pGPOutFeatureClassName = pGPUtilities.UnpackGPValue(pGPOutFeatureClassName)
                End If
                ' The angle is converted the same way. The 3 to 10 range is enforced by the domain
                ' defined in ParameterInfo, not here.
                Dim iCutAngle As Short = pGPOutFeatureClassName.GetAsText

                pGPParam = pArrParameters.Element(4)
                pGPOutFeatureClassName = pGPParam.Value
                If TypeOf pGPOutFeatureClassName Is IGPVariable Then
                    pGPOutFeatureClassName = pGPUtilities.UnpackGPValue(pGPOutFeatureClassName)
                End If
                strSimplifyOption = pGPOutFeatureClassName.GetAsText

                'get the simplify option
                'convert the string to a constant 
                Dim bConServePostLines As Boolean
                ' Only the first coded option sets the flag to True. The other coded value, or any
                ' other text, yields False.
                If strSimplifyOption = ResourceLoader.GetString(60130) Then
                    bConServePostLines = True
                Else
                    bConServePostLines = False
                End If
                'Do initial Check
                If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                    Dim blnIsAOLActive As Boolean = NativeMethods.IsAOLActive(ResourceLoader.GetString(148))
                    Exit Sub
                Else
                    'Check For License
                    If Not KeyTable.IsExtensionCodeAvailable(KeyTable.GetExtensionCode()) Then
                        Dim blnIsAOLActive As Boolean = NativeMethods.IsAOLActive(ResourceLoader.GetString(148))
                        Exit Sub
                    End If
                End If

                ' Deletion happens only when the output existed and OverwriteOutput was set, and a
                ' warning naming the output is added first.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(strOutFCName & ResourceLoader.GetString(153542))
                    pGPUtilities.Delete(pOutVal)
                End If

                Dim strOpName As String = ResourceLoader.GetString(155425)
                Dim strDisplayName As String = IGPFunction_DisplayName
                Dim strPurposeStr As String = ResourceLoader.GetString(155480)
                Dim bShowGP As Boolean = True
                'do the entry filing for the GP
                Dim ET As Boolean = DialogHelper.DoFilingForGPOperations(strPurposeStr, strDisplayName, bShowGP)
                ' The flag is set after the opening entry is written, so an exception thrown from
                ' the smoothing call is followed by a closing entry in the Catch.
                bFilingOpen = True

                ' The selected input feature class is smoothed into a new feature class named by
                ' the output text. It uses the tolerance, the angle and the option flag, plus two
                ' zero arguments and a resource-supplied value.
                Dim pOutputFC As IFeatureClass = FeatureClassBuilder.SmoothFeatureClass(pFeatureClass, strOutFCName, ResourceLoader.GetString(60267), iSmoothTolerance, iCutAngle, bConServePostLines, 0, 0)
                ' A Nothing result is treated as failure: an error naming the tool is added, and a
                ' failure entry is filed before the closing entry.
                If pOutputFC Is Nothing Then
                    message.AddError(2, ResourceLoader.GetString(153836) _
                                     & strDisplayName & strOpName)
                    DialogHelper.DoFilingForGPOperations(ResourceLoader.GetString(54021), strDisplayName, True)
                    ET = DialogHelper.DoFilingForGPOperations(ResourceLoader.GetString(54036), "", False)
                    Exit Sub
                Else
                    ' On success a success entry is filed and then the same closing entry as the
                    ' failure path, so each completed run writes an outcome followed by a close.
                    ET = DialogHelper.DoFilingForGPOperations(ResourceLoader.GetString(54127), strDisplayName, True)
                    ET = DialogHelper.DoFilingForGPOperations(ResourceLoader.GetString(54036), "", False)
                End If

            Catch ex As Exception
                ' Every exception during Execute is reported as an error with Err.Description.
                ' After an exception, no filing outcome is written, only the closing entry.
                message.AddError(2, ResourceLoader.GetString(188138) & Err.Description)
                If bFilingOpen Then DialogHelper.DoFilingForGPOperations(ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub
    End Class
End Namespace
