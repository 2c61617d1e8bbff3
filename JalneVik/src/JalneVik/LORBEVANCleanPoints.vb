' Implements a geoprocessing tool that writes a cleaned copy of a point feature layer to a new
' feature class. The framework reads ParameterInfo to build three parameters and calls Validate
' while the user edits them, so that both output parameters carry a derived schema. It then calls
' Execute with the chosen values. Validate and Execute both use the pInValue field as scratch
' space, and Validate caches the parameter definitions in pInArray. Execute hands the point work
' to OutputBuilder.CleanPoints and records its progress through DialogHelper.WriteLog entries,
' closing the run with a final entry.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
#Region "Clean Points"
Public Class LORBEVANCleanPoints
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch holder for the unpacked value being examined. Validate and Execute overwrite it for
    ''' each parameter they read, so it carries no meaning from one call to the next.
    ''' </summary>
    Private pInValue As IGPValue
    ''' <summary>
    ''' Parameter definitions that Validate uses as the reference list for InternalValidate. Its
    ''' Count sets how many parameters the per-index loop visits.
    ''' </summary>
    Private pInArray As IArray
    ''' <summary>
    ''' Shared helper that packs, unpacks and decodes geoprocessing values, checks whether they
    ''' exist and deletes them.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Asks NativeMethods on every read. The setter discards the assigned value, so a caller cannot
    ''' override the answer.
    ''' </summary>
    Public Property [CanRunInBackground]() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundSupported()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' The display name comes from the resource table, and Execute reuses it as the tool name in
    ''' log entries and error text.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(51037)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(135), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1013
        End Get
    End Property

    ''' <summary>
    ''' The help document path is built from the running application's directory, so it follows the
    ''' installation.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return AppServices.ApplicationInstance.Info.DirectoryPath & "\ET_GeoWizards_Pro.pdf"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "GC_CleanPoints.xml"
        End Get
    End Property

    ''' <summary>
    ''' Internal tool name for the framework, separate from the localized display name.
    ''' </summary>
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "CleanPoints119"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No custom renderer is supplied for any parameter.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' The tool reports itself as licensed only when KeyTable.IsLicensed returns True.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a fresh array of three parameter definitions on every read. Any exception returns
    ''' Nothing rather than a partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pPararray As IArray = New ESRI.ArcGIS.esriSystem.Array


                'Parameters
                ' 0 Input point layer
                ' 1 Full path name to output point feature class
                ' 2 Precision
                '-----------------------------------------------------------------
                Dim pFCDom As IGPFeatureClassDomain
                ' Each definition needs its own parameter object, so the variable is reassigned to
                ' a new GPParameterClass before each later block. Otherwise the array entries
                ' would share one object.
                Dim pParameter As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

                ' The domain limits the input layer to point geometry, so the framework's
                ' validation rejects line or polygon layers.
                pFCDom = New GPFeatureClassDomainClass
                pFCDom.AddType(esriGeometryType.esriGeometryPoint)


                pParameter.DataType = New GPFeatureLayerType
                pParameter.Domain = pFCDom
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = ResourceLoader.GetString(153949)
                pParameter.Name = ResourceLoader.GetString(153976)
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pPararray.Add(pParameter)
                '
                '
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Second parameter: a required output feature class whose schema Validate derives
                ' from the input.
                pParameter.DataType = New DEFeatureClassType
                pParameter.Value = New DEFeatureClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = ResourceLoader.GetString(154003)
                pParameter.Name = ResourceLoader.GetString(154044)
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pPararray.Add(pParameter)

                ' Third parameter, which is optional. Execute reads its text and treats empty or
                ' blank text as no custom setting.
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New DEFeatureClassType
                pParameter.Value = New DEFeatureClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = ResourceLoader.GetString(178698)
                pParameter.Enabled = True
                pParameter.Name = ResourceLoader.GetString(178747)
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                pPararray.Add(pParameter)
                Return pPararray
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs on every parameter edit. The generic InternalValidate checks come first, then per-index
    ''' work derives the output schemas and packs them back into paramvalues.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Dim pPoints As IFeatureClass = Nothing
        Dim pMessage As IGPMessage
        Try
            NativeMethods.InitializeValidation()
            ' This array is built lazily from ParameterInfo on the first call and kept, since
            ' Execute reads paramvalues through a local array.
            If pInArray Is Nothing Then pInArray = IGPFunction_ParameterInfo
            ' InternalValidate yields one message per parameter, and the loop reads message j, so
            ' pInArray and paramvalues must match in count and order.
            pGPMessages = m_gpUtilities.InternalValidate(pInArray, paramvalues, updateValues, True, envMgr)
            '
            '
            Dim pParam As IGPParameter
            Dim pEditParam As IGPParameter
            Dim pFullPath As String
            Dim pAsText As String
            Dim pDSpath As String
            ' Index j follows the order in ParameterInfo: 0 is the input layer, and 1 and 2 are
            ' the feature-class outputs.
            For j As Integer = 0 To pInArray.Count - 1

                pParam = pInArray.Element(j)
                pEditParam = paramvalues.Element(j)
                ' Values held in variables are unpacked so that the empty checks and text reads
                ' see the underlying data.
                pInValue = m_gpUtilities.UnpackGPValue(pEditParam)
                pMessage = pGPMessages.GetMessage(j)

                ' Input point layer
                ' ------------
                If Not pInValue.IsEmpty Then
                    If j = 0 Then
                        If m_gpUtilities.Exists(pInValue) Then
                            pAsText = pInValue.GetAsText
                            ' If the text contains the separator string from the resource table,
                            ' only the first part is kept.
                            If pAsText.Contains(ResourceLoader.GetString(53818)) Then
                                pAsText = PathNormalizer.FirstSubStr(pAsText)
                            End If
                            ' Decoding happens only when the layer exists, so a missing layer
                            ' leaves pPoints as Nothing.
                            Call m_gpUtilities.DecodeFeatureLayer(pInValue, pPoints, Nothing)
                        End If

                        ' Read output points path
                        ' ------------------------
                    ElseIf j = 1 Then
                        pFullPath = pInValue.GetAsText
                        If pFullPath.Contains(ResourceLoader.GetString(53818)) Then
                            pFullPath = PathNormalizer.FirstSubStr(pFullPath)
                        End If
                        ' GetWorkspaceType classifies the output path. An empty result leaves the
                        ' output value untouched.
                        pDSpath = FieldHelper.GetWorkspaceType(pFullPath)
                        If Not pDSpath = String.Empty Then
                            Dim pClonedValue As IGPValue
                            Dim pParameter As IGPParameter = paramvalues.Element(0)

                            Dim pValue As IGPValue = m_gpUtilities.UnpackGPValue(pParameter)
                            Dim pInpTable As IDETable = m_gpUtilities.DecodeDETable(pValue)

                            ' If the input cannot be decoded as a table, the remaining parameters
                            ' are not examined and the messages gathered so far are returned.
                            If pInpTable Is Nothing Then Return pGPMessages
                            Dim pInpFeatCls As IDEFeatureClass = pInpTable
                            Dim pInpFields As IFieldsEdit = pInpTable.Fields
                            Dim pClonedInpFields As IClone = pInpFields
                            ' The input fields are cloned so that replacing the geometry fields
                            ' for the output cannot change the input parameter's schema.
                            Dim pOutFields As IFieldsEdit = pClonedInpFields.Clone()
                            Dim pOutputFields As IFields = Nothing


                            ' Three workspace kinds are recognized. The first gets its geometry
                            ' fields replaced without a spatial reference. The other two get WGS84
                            ' geometry fields after a field-name check. Any other kind raises an
                            ' error on this parameter and ends validation.
                            If pDSpath = ResourceLoader.GetString(62093) Then
                                pOutputFields = FieldHelper.ReplaceGeometryFields(pOutFields, Nothing)
                            ElseIf pDSpath = ResourceLoader.GetString(66182) Or pDSpath = ResourceLoader.GetString(62112) Then
                                Dim pVerification As Boolean = True
                                ' VerifyFieldNames reports its result through pVerification. The
                                ' conflict error is raised only when the check itself succeeds and
                                ' then flags a clash.
                                If FieldHelper.VerifyFieldNames(pFullPath, pVerification) Then
                                    If Not pVerification Then
                                        pGPMessages.ReplaceError(j, 2, pParam.DisplayName & ".The output field names (FID & Shape) conflict with reserved keywords.")
                                        Return pGPMessages
                                    End If
                                End If
                                pOutputFields = FieldHelper.ReplaceGeometryFieldsWGS84(pOutFields)
                            Else
                                pGPMessages.ReplaceError(j, 2, pParam.DisplayName & ResourceLoader.GetString(155366))
                                Return pGPMessages
                            End If
                            ' If either replacement returns Nothing, the cloned input fields are
                            ' kept unchanged.
                            If Not pOutputFields Is Nothing Then pOutFields = pOutputFields

                            ' The output's own value is cloned, given the input's shape type and
                            ' the new field set, and packed back into the edited parameter.
                            ' Because the work is done on a clone, pInValue itself is not
                            ' modified.
                            pClonedInpFields = pInValue
                            pClonedValue = pClonedInpFields.Clone()
                            Dim pOutputFC As IDEFeatureClass = pClonedValue
                            pOutputFC.ShapeType = pInpFeatCls.ShapeType
                            pInpTable = pOutputFC
                            pInpTable.Fields = pOutFields
                            pClonedValue = pInpTable
                            m_gpUtilities.PackGPValue(pClonedValue, pEditParam)
                        End If
                    ElseIf j = 2 Then
                        Dim pAsText2 As String
                        Dim pSpatRef As String
                        pAsText2 = pInValue.GetAsText
                        If pAsText2.Contains(ResourceLoader.GetString(53818)) Then
                            pAsText2 = PathNormalizer.FirstSubStr(pAsText2)
                        End If
                        pSpatRef = FieldHelper.GetWorkspaceType(pAsText2)


                        ' A clone of the third parameter's value is marked as point geometry and
                        ' packed back, whatever the input's shape type is.
                        Dim pClone As IClone = pInValue
                        Dim pClonedValue As IGPValue = pClone.Clone()
                        Dim pOutputPointFC_new As IDEFeatureClass = pClonedValue
                        pOutputPointFC_new.ShapeType = esriGeometryType.esriGeometryPoint
                        pClonedValue = pOutputPointFC_new
                        m_gpUtilities.PackGPValue(pClonedValue, pEditParam)
                    End If

                End If
            Next j
            ' Return the messages
            '--------------------
            Return pGPMessages
        Catch
            ' Any exception during validation becomes a single error that wraps Err.Description
            ' between two resource strings, and no further parameters are checked.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the three parameter values in order, then resolves overwrite conflicts and runs the
    ''' licence checks. After that it deletes any outputs marked for overwrite, cleans the points
    ''' and logs the result. Failures are reported through message.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pCustomCP As Boolean
        Dim pPntPath As IFeatureClass = Nothing
        Dim pPntPath2 As IFeatureClass
        Dim pEvalStr As String = String.Empty
        Dim pToolName As String

        Dim bProgressOpen As Boolean = False
        Try
            Dim pInArray As IArray = paramvalues

            '
            'Extract parameter values
            Dim pParm As IGPParameter = pInArray.Element(0)
            pInValue = pParm.Value
            ' Each value is unpacked when it is a variable, so that decoding and text reads see
            ' the real data.
            If TypeOf pInValue Is IGPVariable Then pInValue = m_gpUtilities.UnpackGPValue(pInValue)
            ' pPntPath receives the decoded input feature class and is passed unchanged to
            ' CleanPoints.
            Call m_gpUtilities.DecodeFeatureLayer(pInValue, pPntPath, Nothing)


            'Read output point path
            pParm = pInArray.Element(1)
            pInValue = pParm.Value
            If TypeOf pInValue Is IGPVariable Then pInValue = m_gpUtilities.UnpackGPValue(pInValue)
            Dim pFullPointPath As String = pInValue.GetAsText


            'Check for output workspace overwrite option.
            Dim pGeoprocessor As IGeoProcessorSettings = envMgr
            ' When OverwriteOutput is set, an existing output is deleted after the licence checks
            ' and before the points are cleaned.
            Dim pOutVal As IGPValue = Nothing
            ' Only the decision is recorded here. Because the deletion waits, an early exit such
            ' as a failed licence check leaves the existing data in place.
            If m_gpUtilities.Exists(pInValue) Then
                If pGeoprocessor.OverwriteOutput Then
                    pOutVal = pInValue
                Else
                    message.AddError(2, pFullPointPath & " already exists. Geoprocessor has been set not to overwrite existing outputs")
                    Exit Sub
                End If
            End If

            'Read input precision parameter
            pParm = pInArray.Element(2)
            pInValue = pParm.Value
            If TypeOf pInValue Is IGPVariable Then pInValue = m_gpUtilities.UnpackGPValue(pInValue)
            Dim pPrec As String = pInValue.GetAsText


            'Check for output overwrite option
            Dim pOutVal2 As IGPValue = Nothing
            ' The third value gets the same existence and overwrite test as the output path. If it
            ' exists and OverwriteOutput is off, the run stops with an error.
            If m_gpUtilities.Exists(pInValue) Then
                If pGeoprocessor.OverwriteOutput Then
                    pOutVal2 = pInValue
                Else
                    message.AddError(2, pPrec & " already exists. Geoprocessor has been set not to overwrite existing outputs")
                    Exit Sub
                End If
            End If


            'If input precision is not empty then set custom value to true.
            If Len(Trim(pPrec)) = 0 Then
                pCustomCP = False
            Else
                pCustomCP = True
            End If

            'Exit if the license check fails
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If Not KeyTable.IsValidKey(KeyTable.GetKey()) Then
                NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(pFullPointPath & " already exists. It will be overwritten by geoprocessor")
                ' The deletion happens before CleanPoints, so the new output can be written at the
                ' same path.
                m_gpUtilities.Delete(pOutVal)
            End If
            If pOutVal2 IsNot Nothing Then
                message.AddWarning(pPrec & " already exists. It will be overwritten by geoprocessor")
                m_gpUtilities.Delete(pOutVal2)
            End If

            Dim pOutputFC As IFeatureClass = Nothing
            ' pEvalStr is appended to the error text if CleanPoints returns Nothing.
            pEvalStr = "Clean Points Executing"
            pToolName = IGPFunction_DisplayName
            ' The start entry is written, and bProgressOpen set, only after every check has
            ' passed. This means the exits above never need a closing log entry.
            DialogHelper.WriteLog(ResourceLoader.GetString(155480), pToolName, True)
            bProgressOpen = True


            'Clean the points
            pPntPath2 = OutputBuilder.CleanPoints(pPntPath, pFullPointPath, pCustomCP, pPrec, pOutputFC)

            'Report an error if no output was created
            If pPntPath2 Is Nothing Then
                ' On failure, one error is added, then a failure entry and the closing entry are
                ' written.
                message.AddError(2, ResourceLoader.GetString(153836) & pToolName & pEvalStr)
                DialogHelper.WriteLog(ResourceLoader.GetString(54021), pToolName, True)
                DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' On success, a success entry is written, followed by the same closing entry used on
            ' failure.
            DialogHelper.WriteLog(ResourceLoader.GetString(54127), pToolName, True)
            DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)

        Catch
            ' An exception adds one error and, when the start entry was written, the closing entry.
            message.AddError(2, ResourceLoader.GetString(178796) & Err.Description)
            If bProgressOpen Then DialogHelper.WriteLog(ResourceLoader.GetString(54036), "", False)
        End Try


    End Sub
End Class
#End Region
End Namespace
