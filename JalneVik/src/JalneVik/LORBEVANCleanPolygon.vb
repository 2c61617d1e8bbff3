' Defines a geoprocessing tool that takes a polygon feature layer, an output feature class, a
' numeric value and an optional output point feature class, and hands them to
' PolygonGeneralizer.CleanPolygonsGP. The framework calls ParameterInfo for the four definitions,
' Validate repeatedly while the user edits them, and Execute once to run. Validate fills a default
' for the numeric value from the input's feature count and derives output schemas from the input's
' fields, so the index order 0 to 3 fixed in ParameterInfo is relied on throughout. Execute checks
' existing outputs against the overwrite setting, passes two gating checks, deletes outputs being
' replaced, then wraps the cleaning call in edit-step calls.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Editor
Imports System.Runtime.InteropServices.Marshal
Imports App

Namespace JalneVik
''' <summary>
''' Implements IGPFunction for the tool contract and IGPToolBackground so the framework can ask
''' whether the tool may run in the background.
''' </summary>
Public Class LORBEVANCleanPolygon
    Implements IGPFunction
    Implements IGPToolBackground

    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value; Validate and Execute
    ''' overwrite it at each step, so its content only means something right after it is assigned.
    ''' </summary>
    Dim pValue As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled on the first Validate from ParameterInfo and then reused;
    ''' Validate pairs them index by index with the live values.
    ''' </summary>
    Dim pParams As IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, decoding, existence checks, deletion and the
    ''' framework's internal validation.
    ''' </summary>
    Dim pGPUtilities As IGPUtilities = New GPUtilitiesClass
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' Background capability is whatever NativeMethods.GetReg reports at the moment of the
            ' query.
            CanRunInBackground = NativeMethods.GetReg()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ResourceLoader.GetString(9186)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Dim val As Integer
            IGPFunction_FullName = NameFactory.GetName(val)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 1014
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined directly to a resource string; no
            ' separator is added here, so the resource text must supply one.
            IGPFunction_HelpFile = AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ResourceLoader.GetString(182186)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            IGPFunction_Name = ResourceLoader.GetString(2029)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The tool reports itself licensed only when KeyTable.FMELicensing is true.
        IGPFunction_IsLicensed = KeyTable.FMELicensing
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' Parameters are added in a fixed order; Validate and Execute address them by
                ' index 0 to 3, so reordering here breaks both.
                Dim pParameters As IArray = New ArrayClass
                'Input Polygon layer (0) 
                Dim InPolyLayer As IGPParameterEdit = New GPParameterClass
                Dim GPFeatureLayerDomain As IGPFeatureClassDomain
                GPFeatureLayerDomain = New GPFeatureClassDomain
                ' The domain accepts polygon geometry only, so non-polygon layers do not satisfy
                ' this parameter.
                GPFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolygon)
                InPolyLayer.DataType = New GPFeatureLayerType
                InPolyLayer.Domain = GPFeatureLayerDomain    ' Must be a polygon feature class
                InPolyLayer.Value = New GPFeatureLayer
                InPolyLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InPolyLayer.DisplayName = ResourceLoader.GetString(153949)
                InPolyLayer.Name = ResourceLoader.GetString(153976)
                InPolyLayer.Enabled = True
                InPolyLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired 'required parameter
                pParameters.Add(InPolyLayer)

                'Output polygon layer (1) 
                Dim OutPolyline As IGPParameterEdit
                OutPolyline = New GPParameterClass
                OutPolyline.DataType = New DEFeatureClassType
                OutPolyline.Value = New DEFeatureClass
                OutPolyline.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                OutPolyline.DisplayName = ResourceLoader.GetString(154003)
                OutPolyline.Name = ResourceLoader.GetString(154044)
                OutPolyline.Enabled = True
                OutPolyline.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(OutPolyline)

                'Maximum Parts (2)
                Dim sRange As IGPParameterEdit = New GPParameterClass
                ' Typed as a double so Validate can compare it against fractions and multiples of
                ' the input's feature count.
                sRange.DataType = New GPDoubleType
                sRange.Value = New GPDouble
                sRange.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                sRange.DisplayName = ResourceLoader.GetString(175764)
                sRange.Enabled = True
                sRange.Name = ResourceLoader.GetString(175795)
                sRange.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(sRange)

                'Output point layer with detected errors (3)
                Dim OutPoints As IGPParameterEdit = New GPParameterClass
                OutPoints.DataType = New DEFeatureClassType
                OutPoints.Value = New DEFeatureClass
                OutPoints.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                OutPoints.DisplayName = ResourceLoader.GetString(182231)
                OutPoints.Enabled = True
                OutPoints.Name = ResourceLoader.GetString(182274)
                ' Optional, so an empty value here makes Execute pass False for point output to
                ' the cleaning call.
                OutPoints.ParameterType = esriGPParameterType.esriGPParameterTypeOptional 'optional parameter
                pParameters.Add(OutPoints)

                'return the pararameters
                IGPFunction_ParameterInfo = pParameters
            Catch
                ' Any failure while building definitions yields Nothing rather than a partial
                ' array.
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        ' Created up front so the Finally block always has a message object to return, even if the
        ' first step throws.
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        'check the input layer
        Dim dblLineCount As Double                 'feature count of input feature class
        Dim i As Integer                        'index value
        Dim pInFL As IFeatureClass = Nothing        'input polygon layer
        Dim pGPParam As IGPParameter                'input parameter
        Dim pOutParam As IGPParameter               'output parameter
        Dim pEnumGPMessage As IGPMessage


        Try
            NativeMethods.RegisterEx()

            'set the parameters
            If pParams Is Nothing Then
                pParams = Me.IGPFunction_ParameterInfo
            End If
            ' The first pass validates live values against the definitions; the loop below then
            ' adds tool-specific checks and may replace messages at the same index.
            pGPMessages = pGPUtilities.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)

            ' check the input layer count, but only if the user has actually chosen a layer (made it non-empty)
            For i = 0 To pParams.Count - 1
                pGPParam = pParams.Element(i)
                pOutParam = paramvalues.Element(i)
                pValue = pGPUtilities.UnpackGPValue(pOutParam)
                pEnumGPMessage = pGPMessages.GetMessage(i)
                ' get the feature layer
                If pValue.IsEmpty <> True Then
                    If i = 0 Then  'check first input layer
                        If pGPUtilities.Exists(pValue) Then
                            Dim sInLyr As String = pValue.GetAsText
                            If sInLyr.Contains(ResourceLoader.GetString(53818)) Then
                                sInLyr = PathNormalizer.RemoveLayerLetter(sInLyr)
                            End If
                            pGPUtilities.DecodeFeatureLayer(pValue, pInFL, Nothing)
                            ' dblLineCount is the input's feature count, used both as the default
                            ' for parameter 2 and as the scale for its warnings.
                            dblLineCount = NativeMethods.FeatureClassCount(pInFL)
                            ' only do this at the beginning, so that it doesn't get overridden
                            Dim pGPParam2 As IGPParameter
                            pGPParam2 = paramvalues.Element(2) ' here we can use a normal case
                            ' Altered stays False until the user edits the value, so later user
                            ' edits are not overwritten; for example, an input with 250 features
                            ' puts 250, formatted with a resource format string, into parameter 2.
                            If pGPParam2.Altered = False Then
                                Dim pGPValue As IGPValue
                                pGPValue = pGPUtilities.UnpackGPValue(pGPParam2)
                                pGPValue.SetAsText(dblLineCount.ToString(ResourceLoader.GetString(176148)))
                                pGPUtilities.PackGPValue(pGPValue, pGPParam2)
                                ' Revalidates so the returned messages reflect the default just
                                ' written instead of the earlier empty value.
                                pGPMessages = pGPUtilities.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)
                            End If
                        End If 'end check input
                    ElseIf i = 1 Then 'check output layer name
                        Dim OutLayer As String = pValue.GetAsText
                        If OutLayer.Contains(ResourceLoader.GetString(53818)) Then
                            OutLayer = PathNormalizer.RemoveLayerLetter(OutLayer)
                        End If
                        ' The first name parsed from the output path selects the output field
                        ' layout; a name matching none of the three resource strings gets an
                        ' error.
                        Dim sName As String = FieldHelper.ParseFirstName(OutLayer)
                        If sName <> String.Empty Then
                            Dim InpPoly As IGPParameter = paramvalues.Element(0)
                            Dim gpFCValue As IGPValue = pGPUtilities.UnpackGPValue(InpPoly)
                            ' The output schema comes from the input's data element; when it can't
                            ' be decoded the function leaves, and the Finally block still returns
                            ' the messages gathered so far.
                            Dim deFC As IDETable = pGPUtilities.DecodeDETable(gpFCValue) ' Decode data element has failsafes
                            If deFC Is Nothing Then
                                'message is included in the DecodeDEtable function
                                Exit Function
                            End If
                            Dim pDEFC As IDEFeatureClass = CType(deFC, IDEFeatureClass)
                            Dim pFieldsEdit As IFieldsEdit = CType(deFC.Fields, IFieldsEdit)
                            Dim pClone As IClone = pFieldsEdit
                            ' Fields are cloned so the helpers below build the output field set
                            ' without changing the input data element's own fields.
                            Dim pCloneFields As IFieldsEdit = pClone.Clone
                            Dim OutFields As IFields = Nothing
                            If sName = ResourceLoader.GetString(62093) Then
                                OutFields = FieldHelper.CreateSimpleLineFields(pCloneFields, Nothing)
                            ElseIf sName = ResourceLoader.GetString(66182) Or sName = ResourceLoader.GetString(62112) Then
                                Dim sRegister As Boolean = True
                                ' sRegister matters only when the check returns True; a False
                                ' sRegister then becomes an error on this parameter.
                                If (FieldHelper.CheckEllipsoidalAttributes(OutLayer, sRegister)) Then
                                    If Not sRegister Then
                                        pGPMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155214))
                                        Exit Function
                                    End If 'could not register resulting fields
                                End If
                                OutFields = FieldHelper.CreateMinMaxPointFields(pCloneFields)
                            Else
                                pGPMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(155366))
                                Return pGPMessages
                            End If
                            ' When a helper returns Nothing, the plain clone of the input fields
                            ' is kept.
                            If OutFields IsNot Nothing Then pCloneFields = OutFields
                            Dim gpoutFCValue1 As IGPValue = pValue
                            Dim cloneOutLayer As IClone = gpoutFCValue1
                            ' Clones the user's output value, gives it the input's shape type and
                            ' the derived fields, and packs it back so the output parameter shows
                            ' its schema before Execute runs.
                            Dim outValue As IGPValue = cloneOutLayer.Clone
                            Dim pDEFeatureClass1 As IDEFeatureClass = outValue
                            pDEFeatureClass1.ShapeType = pDEFC.ShapeType
                            Dim outDEFC As IDETable = pDEFeatureClass1
                            outDEFC.Fields = pCloneFields
                            outValue = outDEFC
                            pGPUtilities.PackGPValue(outValue, pOutParam)
                        End If
                    ElseIf i = 2 Then
                        'check that the value is geq 0
                        If (CDbl(pValue.GetAsText) < 0) Then
                            pGPMessages.ReplaceError(i, 2, pGPParam.DisplayName & ResourceLoader.GetString(153445))
                        ElseIf CDbl(pValue.GetAsText) = 0 Then
                            pGPMessages.ReplaceWarning(i, ResourceLoader.GetString(176155)) 'Value is zero
                        ElseIf CDbl(pValue.GetAsText) > (dblLineCount * 100000) And dblLineCount <> 0 Then
                            pGPMessages.ReplaceWarning(i, ResourceLoader.GetString(176282))
                        ElseIf CDbl(pValue.GetAsText) < (dblLineCount / 100) And dblLineCount <> 0 Then
                            pGPMessages.ReplaceWarning(i, ResourceLoader.GetString(176444))
                        ElseIf CDbl(pValue.GetAsText) > (dblLineCount * 1000) And dblLineCount <> 0 Then
                            pGPMessages.ReplaceWarning(i, ResourceLoader.GetString(176602))
                        End If
                    ElseIf i = 3 Then ' point layer
                        Dim OutPoint As String = pValue.GetAsText
                        If OutPoint.Contains(ResourceLoader.GetString(53818)) Then
                            OutPoint = PathNormalizer.RemoveLayerLetter(OutPoint)
                        End If
                        Dim sName As String = FieldHelper.ParseFirstName(OutPoint)
                        Dim pClone As IClone
                        Dim OutputValue As IGPValue
                        Dim outDEFC As IDEFeatureClass
                        ' The point output gets the user's value cloned with point shape type and
                        ' no field changes, so it is described as a point feature class.
                        pClone = pValue
                        OutputValue = pClone.Clone
                        outDEFC = OutputValue
                        outDEFC.ShapeType = esriGeometryType.esriGeometryPoint
                        OutputValue = outDEFC
                        pGPUtilities.PackGPValue(OutputValue, pOutParam)
                    End If 'end if/else ifs for the gpParameters
                End If 'end logic when parameters are set
            Next 'end for loop

        Catch ex As Exception
            ' Any exception during the checks becomes one error carrying Err.Description between
            ' two resource texts.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
        Finally
            ' Set in Finally so every exit, including the early Exit Function paths, returns
            ' pGPMessages.
            IGPFunction_Validate = pGPMessages
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        ' Filled by DecodeFeatureLayer from parameter 0 and passed straight to the cleaning
        ' routine.
        Dim pInFL As IFeatureClass = Nothing
        Dim pGeoProc As IGeoProcessorSettings
        Dim tempParam As IGPParameter
        ' Records whether the opening edit step ran, so the Catch only makes the closing step call
        ' after the opening one.
        Dim bStepOpen As Boolean = False
        Try
            ' From here on, a local array holds this run's values; the shared field keeps the definitions.
            Dim pParams As IArray = paramvalues
            'input layer
            tempParam = pParams.Element(0)
            pValue = tempParam.Value
            ' A value that arrives as a variable is unpacked to its underlying value before it is
            ' read.
            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            pGPUtilities.DecodeFeatureLayer(pValue, pInFL, Nothing)
            'output layer
            tempParam = pParams.Element(1)
            pValue = tempParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            Dim outFL As String = pValue.GetAsText
            ' The environment manager is read through IGeoProcessorSettings to get the
            ' OverwriteOutput setting.
            pGeoProc = envMgr
            'check if the output or temp output fc exist
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here, not deleted, so a later failing check
            ' leaves it intact; deletion waits until all checks pass.
            If pGPUtilities.Exists(pValue) Then
                If pGeoProc.OverwriteOutput Then
                    pOutVal = pValue
                Else
                    message.AddError(2, outFL & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If
            'max parts
            tempParam = pParams.Element(2)
            pValue = tempParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            Dim sRange As Double, sWv As Boolean
            ' Implicit text-to-Double conversion; text that isn't numeric throws and is reported
            ' by the Catch.
            sRange = pValue.GetAsText
            'output points layer
            tempParam = pParams.Element(3)
            pValue = tempParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            Dim sOutPointLayer As String = pValue.GetAsText
            Dim pOutVal2 As IGPValue = Nothing
            If pGPUtilities.Exists(pValue) Then
                If pGeoProc.OverwriteOutput Then
                    pOutVal2 = pValue
                Else
                    message.AddError(2, sOutPointLayer & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ' A blank or whitespace-only point path turns off point output; sWv carries that
            ' choice into the cleaning call.
            If Len(Trim(sOutPointLayer)) = 0 Then
                sWv = False
            Else
                sWv = True
            End If
            ' The run stops with a message unless twice entry 5 plus entries 2 and 9 of
            ' LookupTables.Offsets add up to 10.
            If (((2 * LookupTables.Offsets(5)) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10) Then
                Call NativeMethods.ReportMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' Second gate: KeyTable.CheckIt must accept KeyTable.GetLicense, or the run stops
            ' before any output is deleted.
            If Not KeyTable.CheckIt(KeyTable.GetLicense) Then
                Call NativeMethods.ReportMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only here, after both gates, with a warning naming each output
            ' being replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outFL & ResourceLoader.GetString(153542))
                pGPUtilities.Delete(pOutVal)
            End If
            If pOutVal2 IsNot Nothing Then
                message.AddWarning(sOutPointLayer & ResourceLoader.GetString(153542))
                pGPUtilities.Delete(pOutVal2)
            End If

            Dim FCName As IFeatureClass = Nothing
            Dim sMessageEnd, FieldName As String
            sMessageEnd = ResourceLoader.GetString(155425)
            ' FieldName holds the tool's display name, used in step captions and in the failure
            ' message.
            FieldName = Me.IGPFunction_DisplayName

            Call DialogHelper.RunEditStep(ResourceLoader.GetString(155480), FieldName, True)
            ' Set right after the opening step call so the Catch knows the closing call is needed.
            bStepOpen = True

            Dim returnFeatureClass As IFeatureClass
            ' Cleaning receives the input class, output path, numeric value, point flag and point
            ' path; a Nothing result is treated as failure.
            returnFeatureClass = PolygonGeneralizer.CleanPolygonsGP(pInFL, outFL, ResourceLoader.GetString(58129), sRange, ResourceLoader.GetString(54199), True, sWv, sOutPointLayer, FCName)
            If returnFeatureClass Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & FieldName & sMessageEnd)
                ' Both outcomes run a result step and then the same closing step call with an
                ' empty caption and False.
                Call DialogHelper.RunEditStep(ResourceLoader.GetString(54021), FieldName, True)
                Call DialogHelper.RunEditStep(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                Call DialogHelper.RunEditStep(ResourceLoader.GetString(54127), FieldName, True)
                Call DialogHelper.RunEditStep(ResourceLoader.GetString(54036), "", False)
            End If
        Catch
            ' A failure anywhere adds one error with Err.Description; the closing step call runs
            ' only if the opening step had already run.
            message.AddError(2, ResourceLoader.GetString(178796) & Err.Description)
            If bStepOpen Then Call DialogHelper.RunEditStep(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
