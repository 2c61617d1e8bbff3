Imports System.Windows.Forms

Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing

Imports App

Namespace JalneVik
''' <summary>
''' Connect Points Geoprocessing Class
''' </summary>
''' <remarks></remarks>
Public Class LORBEVANConnectPoints
    Implements IGPFunction

    ''' <summary>
    ''' Shared by Validate and Execute and overwritten for each parameter in turn. It only ever
    ''' holds the value most recently unpacked.
    ''' </summary>
    Private pGPParams As IGPValue
    ''' <summary>
    ''' Built from ParameterInfo on the first Validate call and kept. Execute replaces it with the
    ''' runtime values and clears it when done, so a later Validate rebuilds the definitions.
    ''' </summary>
    Private gpParameters As IArray
    Private gpUtilities As GPUtilities = New GPUtilities()

    '' Must be implemented. Should return identity of Geoprocessing Function
#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            'Localizable string to display to the user when referring to the function
            'The DisplayName may contain spaces, e.g."Count Features."
            Return ResourceLoader.GetString(30678)
        End Get
    End Property ' DisplayName

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.CreateName(82), IName)
        End Get
    End Property '  FullName

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            'Used with HelpFile; Context ID in the help file that applies to this function
            Return 1022
        End Get
    End Property ' HelpContext

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            'Return help file name (chm) including file path that the ArcGIS Desktop application can find
            Return (My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195))
        End Get

    End Property ' HelpFile

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            'Return help file name (xml) that the ArcGIS Desktop application can find
            Return ResourceLoader.GetString(178839)
        End Get
    End Property ' MetadataFile

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            'Most be unique within ToolBox!
            Return ResourceLoader.GetString(4897)
        End Get
    End Property ' Name

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            'Return a UID object containing the CLSID
            'Nothing returned implies use of standard GPTool Dialog
            Return Nothing
        End Get
    End Property ' DialogCLSID

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer 'IRendererFactory
        'Return an IRendererFactoryObject.GetRenderer for a specified parameter
        Return Nothing
    End Function ' GetRenderer

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        'return if you or any required extensions have the appropriate license
        Return KeyTable.IsLicensed()
    End Function ' IsLicensed 

    ''' <summary>
    ''' Validate and Execute read parameters by position: 0 input points, 1 output lines, 2
    ''' distance, 3 sort order, 4 nearest flag. Reordering or inserting a parameter here shifts
    ''' every index in both methods. Any exception returns Nothing rather than a partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                'All parameters must be describes in order 
                Dim pParameterArray As IArray = New ArrayClass
                Dim pParam As IGPParameterEdit
                Dim gpFeatureClassDomain As IGPFeatureClassDomain

                'First parameter is an input feature class which implements a point
                pParam = New GPParameterClass
                gpFeatureClassDomain = New GPFeatureClassDomain
                gpFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = gpFeatureClassDomain
                pParam.Value = New GPFeatureLayer
                'setting data type, and direction
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(153949)
                pParam.Name = ResourceLoader.GetString(153976)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameterArray.Add(pParam)

                'Second parameter is an output feature class which implements a polyline
                pParam = New GPParameterClass()
                pParam.DataType = New DEFeatureClassType()
                'The name of this output can be seen in the output workspace selection
                'that GPTool dialog will bring up for an output parameter
                pParam.Value = New DEFeatureClass()
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ResourceLoader.GetString(154003)
                pParam.Enabled = True

                pParam.Name = ResourceLoader.GetString(154044)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                'Add output parameter in the parameter array
                pParameterArray.Add(pParam)

                'Third parameter is an input Search Distance Double
                pParam = New GPParameterClass()
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(153215)
                pParam.Enabled = True

                pParam.Name = ResourceLoader.GetString(153246)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                'Add parameter in the parameter array
                pParameterArray.Add(pParam)

                'Fourth parameter is an input SearchSortOrder Long
                pParam = New GPParameterClass()
                pParam.DataType = New GPLongType
                pParam.Value = New GPLong
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(178884)
                pParam.Enabled = True

                pParam.Name = ResourceLoader.GetString(178943)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                'Add parameter in the parameter array
                pParameterArray.Add(pParam)

                'Fifth parameter is an input SEARCH_NEARESTFEATURE Boolean
                pParam = New GPParameterClass()
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(154740)
                pParam.Enabled = True

                pParam.Name = ResourceLoader.GetString(154779)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                'Add parameter in the parameter array
                pParameterArray.Add(pParam)

                'Set return value to be the parameter array
                Return pParameterArray

            Catch ex As Exception
                Return Nothing
            End Try

        End Get
    End Property ' ParameterInfo

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, _
    ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim pGPMessages As IGPMessages
        pGPMessages = New GPMessagesClass

        Try
            NativeMethods.CheckOption()
            ' If ParameterInfo returned Nothing, the Count below throws and the catch reports it.
            If gpParameters Is Nothing Then
                gpParameters = IGPFunction_ParameterInfo
            End If
            'Call the utility validation to set default values and data types
            pGPMessages = gpUtilities.InternalValidate(gpParameters, paramvalues, updateValues, True, envMgr)
            Dim iCount As Integer
            For iCount = 0 To gpParameters.Count - 1
                Dim pParam, pFieldMapsParam As IGPParameter
                Dim pOutputName, pOutputType As String
                Dim gpValue As IGPValue
                Dim pGPMessage As IGPMessage

                pParam = gpParameters.Element(iCount)
                pFieldMapsParam = paramvalues.Element(iCount)

                pGPParams = gpUtilities.UnpackGPValue(pFieldMapsParam)
                pGPMessage = pGPMessages.GetMessage(iCount)
                ' Empty values are skipped, so a blank optional distance is never range-checked.
                ' Execute later treats it as 0.
                If pGPParams.IsEmpty = False Then
                    If iCount = 0 Then
                        If (gpUtilities.Exists(pGPParams)) Then
                            pOutputName = pGPParams.GetAsText
                            If pOutputName.Contains(ResourceLoader.GetString(53818)) Then
                                'This change made to validate points in FGDB rather than just shapefiles
                                pOutputName = PathNormalizer.NameFromPath(pOutputName)
                            End If
                        End If
                    ElseIf iCount = 1 Then
                        'determine if derived output can be created
                        pOutputName = pGPParams.GetAsText
                        If pOutputName.Contains(ResourceLoader.GetString(53818)) Then
                            'This change made to validate points in FGDB rather than just shapefiles
                            pOutputName = PathNormalizer.NameFromPath(pOutputName)
                        End If
                        ' An empty result means the type could not be determined. The derived
                        ' schema is then not set and no error is raised here.
                        pOutputType = FieldHelper.FileExtensionCheck(pOutputName)
                        If pOutputType <> String.Empty Then
                            'Set output feature dataset data type with output feature class's data type assigned
                            Dim pInputParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            gpValue = gpUtilities.UnpackGPValue(pInputParam)
                            Dim pDETable As IDETable
                            pDETable = gpUtilities.DecodeDETable(gpValue)
                            ' Returns from inside the loop, so the distance at index 2 is not
                            ' checked on this pass.
                            If pDETable Is Nothing Then
                                Return pGPMessages
                            End If
                            Dim pDEFCs As IDEFeatureClass

                            pDEFCs = DirectCast(pDETable, IDEFeatureClass)
                            Dim pClone As IClone
                            Dim pCloneFEParam, pFieldsEdit As IFieldsEdit
                            ' The fields are cloned so that adding the from/to fields below never
                            ' changes the input layer's own schema.
                            pCloneFEParam = pDETable.Fields
                            pClone = pCloneFEParam
                            pFieldsEdit = pClone.Clone
                            Dim pNewFields As IFields = Nothing
                            Select Case pOutputType
                                Case ResourceLoader.GetString(62093)
                                    Dim pFields As IFields = pFieldsEdit
                                    pNewFields = FieldHelper.CheckShapefileFields(pFields, Nothing)
                                ' Both geodatabase output types share one path. A name that exists
                                ' but is not reported as a feature class is rejected.
                                Case ResourceLoader.GetString(66182), ResourceLoader.GetString(62112)
                                    Dim IsFC As Boolean = True
                                    If FieldHelper.FeatureClassExistsCheck(pOutputName, IsFC) Then
                                        If Not IsFC Then

                                            pGPMessages.ReplaceError(iCount, 2, _
                                            pParam.DisplayName & ResourceLoader.GetString(155214))
                                            Return pGPMessages
                                        End If
                                    End If
                                    Dim pFields As IFields = pFieldsEdit
                                    pNewFields = FieldHelper.CheckGdbFields(pFields)
                                ' Any output type other than the three listed becomes an error on
                                ' the output parameter and ends validation.
                                Case Else

                                    pGPMessages.ReplaceError(iCount, 2, _
                                    pParam.DisplayName & ResourceLoader.GetString(155366))
                                    Return pGPMessages
                            End Select
                            ' If the field checker returns Nothing, the unmodified cloned fields
                            ' are kept.
                            If Not pNewFields Is Nothing Then
                                pFieldsEdit = pNewFields
                            End If

                            Dim pFieldEdit As IFieldEdit

                            ' Each of the four fields is added only when absent, so validating
                            ' repeatedly, or input that already has them, never creates
                            ' duplicates. Two are integer and two are double.
                            Dim pInt As Long = pFieldsEdit.FindField(ResourceLoader.GetString(64602))
                            If pInt = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ResourceLoader.GetString(64602)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pFieldEdit)
                            End If
                            pInt = pFieldsEdit.FindField(ResourceLoader.GetString(64624))
                            If pInt = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ResourceLoader.GetString(64624)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pFieldEdit)
                            End If
                            pInt = pFieldsEdit.FindField(ResourceLoader.GetString(82458))
                            If pInt = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ResourceLoader.GetString(82458)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldEdit)
                            End If
                            pInt = pFieldsEdit.FindField(ResourceLoader.GetString(91182))
                            If pInt = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ResourceLoader.GetString(91182)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pFieldEdit)
                            End If
                            Dim pGPParamsClone As IGPValue
                            ' The output value is cloned before its shape type is set to polyline.
                            ' The input geometry type and fields are copied, not shared.
                            pClone = pGPParams
                            pGPParamsClone = pClone.Clone
                            Dim pDEFCsClone As IDEFeatureClass
                            pDEFCsClone = pGPParamsClone
                            pDEFCsClone.ShapeType = esriGeometryType.esriGeometryPolyline
                            'the output is derived from the input source, so directly use its Inputfields
                            pDETable = pDEFCsClone
                            pDETable.Fields = pFieldsEdit
                            pGPParamsClone = pDETable
                            ' Writes the derived schema back into the caller's value at index 1,
                            ' so the dialog and later tools see the output's fields before Execute
                            ' runs.
                            Call gpUtilities.PackGPValue(pGPParamsClone, pFieldMapsParam)
                        End If
                    ElseIf iCount = 2 Then
                        ' Only negatives are rejected, so 0 passes. Text that CDbl cannot convert
                        ' throws and is reported by the catch below as a general validation error.
                        If CDbl(pGPParams.GetAsText) < 0 Then
                            pGPMessages.ReplaceError(iCount, 2, _
                            pParam.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    End If
                End If
            Next iCount
            Return pGPMessages

        Catch ex As Exception
            ' Any failure during validation becomes one error in the returned messages instead of
            ' propagating to the host.
            pGPMessages.AddError(2, String.Concat(ResourceLoader.GetString(153516), Err.Description, ResourceLoader.GetString(153523)))

            Return pGPMessages
        End Try

    End Function ' Validate

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, _
    ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, _
    ByVal message As IGPMessages) Implements IGPFunction.Execute

        ' Starts as Nothing and is filled by DecodeFeatureLayer through its reference argument.
        Dim pFClass As IFeatureClass = Nothing
        Dim bProgressShown As Boolean = False

        Try

            'Save parameters locally
            'Parameters may be accessed by name but be sure to search to find out if
            'the parameters have been reordered
            gpParameters = paramvalues

            ' Input Features
            Dim pParam As IGPParameter = gpParameters.Element(0)
            pGPParams = pParam.Value

            'get the input featureclass from the layer
            If TypeOf pGPParams Is IGPVariable Then
                pGPParams = gpUtilities.UnpackGPValue(pGPParams)
            End If

            Dim pSpecifiedWhereClause As IQueryFilter = Nothing
            gpUtilities.DecodeFeatureLayer(pGPParams, pFClass, pSpecifiedWhereClause)

            'get the output table
            pParam = gpParameters.Element(1)
            pGPParams = pParam.Value
            If TypeOf pGPParams Is IGPVariable Then
                pGPParams = gpUtilities.UnpackGPValue(pGPParams)
            End If
            Dim OutputName As String = pGPParams.GetAsText
            'Overwrite check
            Dim geoprocessorSettings As IGeoProcessorSettings = envMgr
            ' When the output exists, overwrite deletes it with a warning. Otherwise the tool
            ' stops with an error before doing any work.
            Dim pOutVal As IGPValue = Nothing
            If gpUtilities.Exists(pGPParams) Then
                If geoprocessorSettings.OverwriteOutput = True Then
                    pOutVal = pGPParams
                Else
                    message.AddError(2, OutputName & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            'get the search distance
            pParam = gpParameters.Element(2)
            pGPParams = pParam.Value
            If TypeOf pGPParams Is IGPVariable Then
                pGPParams = gpUtilities.UnpackGPValue(pGPParams)
            End If
            Dim Dist As Double
            ' A blank or non-numeric distance falls back to 0.0.
            If IsNumeric(pGPParams.GetAsText) Then
                Dist = CDbl(pGPParams.GetAsText)
            Else
                Dist = 0.0
            End If

            'get the search sort order
            pParam = gpParameters.Element(3)
            pGPParams = pParam.Value
            If TypeOf pGPParams Is IGPVariable Then
                pGPParams = gpUtilities.UnpackGPValue(pGPParams)
            End If
            Dim SortOrd As Integer
            ' A blank or non-numeric sort order falls back to 1.
            If IsNumeric(pGPParams.GetAsText) Then
                SortOrd = CInt(pGPParams.GetAsText)
            Else
                SortOrd = 1
            End If

            'get the search nearest feature
            pParam = gpParameters.Element(4)
            pGPParams = pParam.Value
            If TypeOf pGPParams Is IGPVariable Then
                pGPParams = gpUtilities.UnpackGPValue(pGPParams)
            End If
            Dim bSearchNearest As IGPBoolean
            ' If the value is not a GPBoolean, the cast throws and the catch reports it as an
            ' execution error.
            bSearchNearest = pGPParams
            'Search Nearest
            Dim SearchNear As Boolean = bSearchNearest.Value


            'checkout license
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim bLicense As Boolean = NativeMethods.LicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If
            If Not KeyTable.CheckExtension(KeyTable.GetLicenseManager()) Then
                'Message to say that function cannot be completed
                Dim bSuccess As Boolean = NativeMethods.LicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            If pOutVal IsNot Nothing Then
                message.AddWarning(OutputName & ResourceLoader.GetString(153542))
                gpUtilities.Delete(pOutVal)
            End If

            Dim pTitle, pMessage, pCaption As String
            'Defined Title and Message string from Main Process
            pMessage = ResourceLoader.GetString(155425)
            pCaption = IGPFunction_DisplayName
            pTitle = ResourceLoader.GetString(155480)
            ' Opens the progress dialog. Each normal exit after this point shows a closing message
            ' and then calls ShowProgress with False to hide it.
            Dim bShow As Boolean = DialogHelper.ShowProgress(pTitle, pCaption, True)
            bProgressShown = True

            'Connect the points
            Dim pFCout As IFeatureClass
            ' A Nothing result means the lines were not built. The error names the tool through
            ' pCaption.
            pFCout = ConnectPointsProcessor.ConnectPoints(pFClass, OutputName, SortOrd, Dist, SearchNear)
            If pFCout Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & pCaption & pMessage)
                bShow = DialogHelper.ShowProgress(ResourceLoader.GetString(54021), pCaption, True)
                bShow = DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If

            ' Success message first, then the dialog is hidden.
            bShow = DialogHelper.ShowProgress(ResourceLoader.GetString(54127), pCaption, True)
            DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)

        Catch ex As Exception
            'Unhandled exceptions in your code should be caught handled here
            message.AddError(2, ResourceLoader.GetString(158368) & Err.Description)
            If bProgressShown Then
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            End If

        Finally
            gpParameters = Nothing
        End Try

    End Sub ' Execute

#End Region 'IGPFunction Members

End Class ' Class LORBEVANConnectPoints
End Namespace
'End of Connect Points Geoprocessing Class
