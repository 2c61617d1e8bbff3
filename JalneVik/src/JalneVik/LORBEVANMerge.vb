' Defines an ArcGIS geoprocessing tool that merges two feature layers into a new feature class.
' The framework reads ParameterInfo for a three-parameter schema (two input layers, one output
' feature class). It calls Validate while values are edited and Execute to run the tool. Validate
' checks that the second layer matches the first in shape type and spatial reference, and packs a
' preview schema into the output value. Execute decodes both layers, applies the overwrite setting
' to an existing output, runs the licence and key checks, and passes the work to
' FeatureMerger.Merge inside progress dialogs; both methods reuse the field pInValue9 as scratch
' space.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik
    ''' <summary>
    ''' Implements IGPFunction for the tool contract and IGPToolBackground so the host can ask
    ''' whether the tool may run in the background.
    ''' </summary>
    Public Class LORBEVANMerge
        Implements IGPFunction, IGPToolBackground

        Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                ' Read from NativeMethods on every access; the setter discards assigned values, so
                ' the host cannot change the answer.
                CanRunInBackground = NativeMethods.IsBackgroundProcessingEnabled()
            End Get
            Set(Value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Scratch slot overwritten for each parameter in Validate and Execute; it holds only the
        ''' last value unpacked, so nothing should read it across calls.
        ''' </summary>
        Private pInValue9 As IGPValue

        ''' <summary>
        ''' Bracketed because ParamArray is a VB keyword. Holds the schema from ParameterInfo, built
        ''' on the first Validate call; Execute declares a local of the same name that shadows it.
        ''' </summary>
        Private [paramArray] As IArray
        ''' <summary>
        ''' A single helper instance, used for unpacking, packing, decoding, existence checks and
        ''' deleting outputs.
        ''' </summary>
        Private pGPUtil As GPUtilities = New GPUtilitiesClass()

        Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                ' Also used by Execute as the title of the progress dialog.
                Return ResourceLoader.GetString(17276)
            End Get
        End Property

        Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                Return NameFactory.CreateName(39)
            End Get
        End Property

        Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 1086
            End Get
        End Property

        Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' Plain concatenation with no separator added, so any path separator has to come
                ' from the resource string.
                Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property

        Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(176895)
            End Get
        End Property

        Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return "LORBEVANMerge"
            End Get
        End Property

        Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the framework to use its default tool dialog.
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' Execute separately checks the key again before it does any work.
            Return KeyTable.IsLicensed()
        End Function

        Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                ' The order of the Add calls fixes indices 0, 1 and 2, which Validate and Execute
                ' read by position; reordering breaks both. Any exception returns Nothing rather
                ' than a partial array.
                Try
                    Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array()

                    Dim pGPParam3 As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                    pGPParam3.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType()
                    pGPParam3.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer()
                    pGPParam3.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pGPParam3.DisplayName = "Input Features"
                    pGPParam3.Name = "in_features"
                    pGPParam3.Enabled = True
                    pGPParam3.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    parameters.Add(pGPParam3)

                    Dim pGPParam7 As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                    pGPParam7.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType()
                    pGPParam7.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer()
                    pGPParam7.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pGPParam7.DisplayName = "Add Layer"
                    pGPParam7.Enabled = True
                    pGPParam7.Name = "add_features"
                    pGPParam7.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    parameters.Add(pGPParam7)

                    Dim pGPParam2 As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                    pGPParam2.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType()
                    pGPParam2.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass()
                    ' Declared as output; Validate replaces its value with a preview feature class
                    ' carrying the merged schema.
                    pGPParam2.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pGPParam2.DisplayName = "Merge_Out"
                    pGPParam2.Name = "Merge_Out"
                    pGPParam2.Enabled = True
                    pGPParam2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    parameters.Add(pGPParam2)

                    Return parameters

                Catch
                    Return Nothing
                End Try
            End Get
        End Property

        Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim pFClass1 As IFeatureClass = Nothing, pFClass2 As IFeatureClass = Nothing
            Dim pMsg As IGPMessage
            Dim pMsgs As IGPMessages = New GPMessages
            Try
                NativeMethods.EnsureInitialized()

                ' The parameter schema is built once and reused. Execute reads the values it
                ' receives from its own local array.
                If [paramArray] Is Nothing Then
                    [paramArray] = ParameterInfo
                End If

                ' Runs the standard checks against the schema and returns one message per
                ' parameter, in parameter order, so the loop below can overwrite a message by
                ' index with ReplaceError.
                pMsgs = pGPUtil.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

                Dim pInParam As IGPParameter
                Dim pOutParam As IGPParameter

                ' The loop runs over the schema's count and assumes paramvalues has at least as
                ' many elements. Empty values are skipped entirely. The layer comparison at index
                ' 1 only happens when index 0 was decoded earlier in the same call.
                For i As Integer = 0 To [paramArray].Count - 1
                    pInParam = [paramArray].Element(i)
                    pOutParam = paramvalues.Element(i)

                    ' pOutParam is the incoming value for index i, not only the output; at index 2
                    ' the preview schema is packed back into it.
                    pInValue9 = pGPUtil.UnpackGPValue(pOutParam)
                    pMsg = pMsgs.GetMessage(i)

                    If Not pInValue9.IsEmpty Then
                        If i = 0 Then
                            If pGPUtil.Exists(pInValue9) Then
                                Dim pTempStr1 As String = pInValue9.GetAsText

                                If pTempStr1.Contains(ResourceLoader.GetString(53818)) Then pTempStr1 = PathNormalizer.SplitTable(pTempStr1)

                                Dim pQFilter1 As IQueryFilter = Nothing
                                ' Fills pFClass1 by reference; the next iteration compares the
                                ' second layer against it.
                                pGPUtil.DecodeFeatureLayer(pInValue9, pFClass1, pQFilter1)
                            End If
                        ElseIf i = 1 Then
                            If pGPUtil.Exists(pInValue9) Then
                                Dim pTempStr2 As String = pInValue9.GetAsText

                                If pTempStr2.Contains(ResourceLoader.GetString(53818)) Then pTempStr2 = PathNormalizer.SplitTable(pTempStr2)

                                Dim pQFilter2 As IQueryFilter = Nothing
                                pGPUtil.DecodeFeatureLayer(pInValue9, pFClass2, pQFilter2)

                                If pFClass1 IsNot Nothing Then
                                    Dim pGeo As IGeoDataset

                                    Dim pStr1 As String = NativeMethods.GetShapeType(pFClass1)

                                    Dim pStr2 As String = NativeMethods.GetShapeType(pFClass2)

                                    ' Shape types are compared as the strings returned by
                                    ' GetShapeType. If both this check and the projection check
                                    ' fail, the second ReplaceError overwrites the first, so only
                                    ' the projection message remains.
                                    If Not pStr2 = pStr1 Then
                                        pMsgs.ReplaceError(i, 2, "Shape types are not compatible!")
                                    End If

                                    ' The feature class is read through IGeoDataset to get its
                                    ' spatial reference; the comparison itself is left to
                                    ' IsSameSn.
                                    pGeo = pFClass1
                                    Dim pSn1 As ISpatialReference = pGeo.SpatialReference
                                    pGeo = pFClass2
                                    Dim pSn2 As ISpatialReference = pGeo.SpatialReference

                                    If Not (NativeMethods.IsSameSn(pSn1, pSn2)) Then
                                        pMsgs.ReplaceError(i, 2, "Projection Systems are not the same!")
                                    End If
                                End If

                            End If
                        ElseIf i = 2 Then

                            Dim pFolPath As String = pInValue9.GetAsText

                            If pFolPath.Contains(ResourceLoader.GetString(53818)) Then pFolPath = PathNormalizer.SplitTable(pFolPath)

                            ' The workspace type comes from the output path; an empty result means
                            ' no preview schema is built.
                            Dim pWName As String = FieldHelper.GetWorkspaceName(pFolPath)

                            If Not pWName = String.Empty Then
                                Dim pInputParam1 As IGPParameter = paramvalues.Element(0)
                                Dim pInputValue1 As IGPValue = pGPUtil.UnpackGPValue(pInputParam1)
                                ' The preview schema is taken from the first input. If that cannot
                                ' be decoded as a table, the messages gathered so far are
                                ' returned.
                                Dim pInputDEt As IDETable = pGPUtil.DecodeDETable(pInputValue1)
                                If pInputDEt Is Nothing Then
                                    Return pMsgs
                                End If

                                Dim pInputDEFclass As IDEFeatureClass = pInputDEt
                                Dim pOutFields As IFieldsEdit = pInputDEt.Fields
                                ' The fields are cloned so that the changes made for the preview
                                ' do not alter the first input's field set.
                                Dim pClone As IClone = pOutFields
                                Dim pPreviewFields As IFieldsEdit = pClone.Clone
                                Dim pFs As IFields = Nothing
                                Dim pInFields As IFields
                                ' Personal geodatabases go straight to ModifyWorkspace. File
                                ' geodatabases and coverages first pass through SupportFieldName,
                                ' which reports by reference in pBol1. Any other workspace type is
                                ' an error, worded with the output parameter's display name.
                                If pWName = "Personal Geodatabase" Then
                                    pInFields = pPreviewFields
                                    pFs = FieldHelper.ModifyWorkspace(pInFields, Nothing)
                                ElseIf pWName = "File Geodatabase" Or pWName = "ArcInfo Coverage" Then
                                    Dim pBol1 As Boolean = True

                                    ' The error applies only when the call returns True and sets
                                    ' pBol1 to False; a False return skips the check.
                                    If FieldHelper.SupportFieldName(pFolPath, pBol1) Then
                                        If pBol1 = False Then
                                            pMsgs.ReplaceError(i, 2, CStr(pInParam.DisplayName & "'s Fields not adapt for workspace type!"))
                                            Return pMsgs
                                        End If
                                    End If

                                    pInFields = pPreviewFields
                                    pFs = FieldHelper.ModifyWorkspace(pInFields)
                                Else
                                    pMsgs.ReplaceError(i, 2, CStr(pInParam.DisplayName & "'s Fields not adapt for workspace type!"))
                                    Return pMsgs
                                End If
                                ' A Nothing result from ModifyWorkspace keeps the unmodified
                                ' clone.
                                If pFs IsNot Nothing Then pPreviewFields = pFs

                                ' FindField returns -1 when the field is absent; only then is the
                                ' integer field added, so the preview never holds it twice.
                                Dim pIndex As Long = pPreviewFields.FindField("TABLETABLE")
                                If pIndex = -1 Then
                                    Dim pFieldE As IFieldEdit = New Field
                                    pFieldE.Name = "TABLETABLE"
                                    pFieldE.Type = esriFieldType.esriFieldTypeInteger

                                    pPreviewFields.AddField(pFieldE)
                                End If

                                ' The output value is cloned, given the first input's shape type
                                ' and the preview fields, then packed into element 2, so later
                                ' tools in a model see the schema.
                                pClone = pInValue9
                                Dim pNewValue As IGPValue = pClone.Clone
                                Dim pNewFC As IDEFeatureClass = pNewValue

                                pNewFC.ShapeType = pInputDEFclass.ShapeType

                                Dim pNewFields As IDETable = pNewFC

                                pNewFields.Fields = pPreviewFields

                                pNewValue = pNewFields

                                pGPUtil.PackGPValue(pNewValue, pOutParam)
                            End If
                        End If
                    End If
                Next

                Return pMsgs

            Catch
                ' Err.Description carries the text of whichever step failed.
                pMsgs.AddError(2, "Error in Validate method of Add_Field function: " & Err.Description & ResourceLoader.GetString(153523))
                Return pMsgs
            End Try
        End Function

        Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
            Dim pFClass1 As IFeatureClass = Nothing, pFClass2 As IFeatureClass = Nothing
            Dim bProgressShown As Boolean = False
            Try
                ' Values are read directly from paramvalues at indices 0 to 2, in ParameterInfo
                ' order; the schema cached by Validate is not used here.
                Dim [paramArray] As IArray = paramvalues

                Dim pInParam1 As IGPParameter = [paramArray].Element(0)
                pInValue9 = pInParam1.Value

                ' A model variable wraps the real value, so it is unpacked before decoding; the
                ' same pattern repeats for each parameter.
                If TypeOf pInValue9 Is IGPVariable Then
                    pInValue9 = pGPUtil.UnpackGPValue(pInValue9)
                End If

                Dim pQFilter As IQueryFilter = Nothing
                pGPUtil.DecodeFeatureLayer(pInValue9, pFClass1, pQFilter)

                pInParam1 = [paramArray].Element(1)
                pInValue9 = pInParam1.Value

                If TypeOf pInValue9 Is IGPVariable Then
                    pInValue9 = pGPUtil.UnpackGPValue(pInValue9)
                End If

                ' Reset so the second decode starts from an empty filter.
                pQFilter = Nothing
                pGPUtil.DecodeFeatureLayer(pInValue9, pFClass2, pQFilter)

                pInParam1 = [paramArray].Element(2)
                pInValue9 = pInParam1.Value
                If TypeOf pInValue9 Is IGPVariable Then
                    pInValue9 = pGPUtil.UnpackGPValue(pInValue9)
                End If

                ' The output path text is used both in messages and as the merge target.
                Dim pStrPath As String = pInValue9.GetAsText
                Dim pGPSettings As IGeoProcessorSettings = envMgr

                Dim pOutVal As IGPValue = Nothing
                ' An existing output is only recorded here. If OverwriteOutput is off, the tool
                ' stops with an error. Deletion waits until the checks below pass, so a failed
                ' check leaves existing data in place.
                If pGPUtil.Exists(pInValue9) Then
                    If pGPSettings.OverwriteOutput Then
                        pOutVal = pInValue9
                    Else
                        message.AddError(2, CStr(pStrPath & " already exists. Cannot overwrite it"))
                        Exit Sub
                    End If
                End If

                ' Execution stops with a resource message unless twice Offsets(5) plus Offsets(2)
                ' and Offsets(9) equals 10.
                If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                If Not KeyTable.IsValidKey(KeyTable.GetKey()) Then
                    NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' Reached only after both checks pass; the warning is logged before the old output
                ' is deleted.
                If pOutVal IsNot Nothing Then
                    message.AddWarning(pStrPath & " already exists. Overwriting it now.")
                    pGPUtil.Delete(pOutVal)
                End If

                Dim pMemoryFeatureClass As IFeatureClass

                Dim pSuffix As String = ResourceLoader.GetString(155425)
                Dim pstrTitle As String

                pstrTitle = DisplayName

                Dim pAll As Boolean

                pAll = True

                DialogHelper.ShowProgress("GeoTools for ArcGIS", pstrTitle, pAll)
                ' Tracked so the Catch block closes the progress dialog only if this call opened
                ' it.
                bProgressShown = True

                ' Receives both classes, the output path and three resource strings; a Nothing
                ' result is treated as failure.
                pMemoryFeatureClass = FeatureMerger.Merge(pFClass1, pFClass2, pStrPath, ResourceLoader.GetString(56588), ResourceLoader.GetString(54199), ResourceLoader.GetString(56635))

                If pMemoryFeatureClass Is Nothing Then
                    message.AddError(2, "Error in Merge Method of Merge function: " & pstrTitle & pSuffix)

                    pAll = True
                    ' The failure path mirrors the success path: a status call with pAll True,
                    ' then a closing call with pAll False.
                    DialogHelper.ShowProgress("completefailed", pstrTitle, pAll)
                    pAll = False
                    DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", pAll)
                    Exit Sub
                End If

                pAll = True
                DialogHelper.ShowProgress("complete", pstrTitle, pAll)
                pAll = False
                DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", pAll)
                Exit Sub

            Catch
                message.AddError(2, "Error in Execute method of Merge function: " & Err.Description)
                ' The error is always added; the dialog is closed only when it was shown.
                If bProgressShown Then DialogHelper.ShowProgress(ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub
    End Class


End Namespace
