' A geoprocessing tool that builds a new polygon feature class from a polyline feature layer.
' ParameterInfo declares five parameters in a fixed order: input polyline layer, output feature
' class, optional Boolean, optional double and optional point layer. Validate and Execute both
' read the parameters by those positions, so the three must change together. Validate fills the
' double with a cell size taken from the input, gives the output a polygon schema with fields
' suited to its workspace, range-checks the double and compares spatial references. Execute
' unpacks the same values, runs license checks and passes the work to
' AppPaths.CreatePolygonFeatureClass.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geodatabase
Imports System.ComponentModel
Imports App
'''   <summary>
'''   <para>Class for building polygons</para>
'''   </summary> 
Namespace JalneVik
''' <summary>
''' Implements both the tool contract and the background-run flag; the class fields below keep their
''' values between calls, so state from one Validate or Execute call remains until the next one
''' overwrites it.
''' </summary>
Public Class LORBEVANBuildPolygons
Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch slot shared by Validate and Execute; it is overwritten at each parameter step and
    ''' holds only the value unpacked most recently.
    ''' </summary>
    Dim pValue As IGPValue
    ''' <summary>
    ''' Caches the parameter definitions that ParameterInfo returns, on the first Validate call;
    ''' Execute declares a local of the same name that hides this field.
    ''' </summary>
    Dim pArr As IArray
    ''' <summary>
    ''' A single utilities instance handles unpacking, packing, existence checks, deletes and layer
    ''' decoding for the whole class.
    ''' </summary>
    Dim pGPUtilities As GPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' The value always comes from NativeMethods; the setter discards any assignment, so callers
    ''' cannot switch background execution.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
            'Property isn't settable
        End Set
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(10836)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return DirectCast(NameFactory.GetFunctionName(8), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1008
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended directly to the application directory path, so it
            ' must carry its own leading separator.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(181794)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2311)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied for this tool.
            Return Nothing
        End Get
    End Property

    Private Function ESRI_ArcGIS_Geoprocessing_IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Whether the tool is available depends on KeyTable alone.
        Return KeyTable.IsToolLicensed()
    End Function


    ''' <summary>
    ''' Builds a new array on each call, so every caller gets its own parameter objects; the index
    ''' of each entry (0 to 4) is what Validate and Execute rely on. If any step throws, Nothing is
    ''' returned, and Validate then fails inside its own Catch when it reads pArr.Count.
    ''' </summary>
    Private ReadOnly Property ESRI_ArcGIS_Geoprocessing_IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get

            Try
                Dim arr As IArray = New Esri.ArcGIS.esriSystem.Array

                Dim pGPParameterEdit As IGPParameterEdit3
                Dim pGPFeatureLayerDomain As IGPFeatureClassDomain

                ' Parameter 0: the domain restricts the input to feature layers with polyline
                ' geometry.
                pGPParameterEdit = New GPParameterClass
                pGPFeatureLayerDomain = New GPFeatureClassDomain
                pGPFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pGPParameterEdit.DataType = New GPFeatureLayerType
                pGPParameterEdit.Domain = pGPFeatureLayerDomain
                pGPParameterEdit.Value = New GPFeatureLayer
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameterEdit.DisplayName = ResourceLoader.GetString(153949)
                pGPParameterEdit.Name = ResourceLoader.GetString(153976)
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                arr.Add(pGPParameterEdit)

                ' Parameter 1: the output has no domain; Validate later sets its shape type and
                ' field list.
                pGPParameterEdit = New GPParameterClass
                pGPParameterEdit.DataType = New DEFeatureClassType
                pGPParameterEdit.Value = New DEFeatureClass
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParameterEdit.DisplayName = ResourceLoader.GetString(154003)
                pGPParameterEdit.Name = ResourceLoader.GetString(154044)
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                arr.Add(pGPParameterEdit)

                ' Parameter 2: an optional flag that Execute passes unchanged to
                ' CreatePolygonFeatureClass as boolProps.
                pGPParameterEdit = New GPParameterClass
                pGPParameterEdit.DataType = New GPBooleanType
                pGPParameterEdit.Value = New GPBoolean
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameterEdit.DisplayName = ResourceLoader.GetString(181839)
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.Name = ResourceLoader.GetString(181884)
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                arr.Add(pGPParameterEdit)

                ' Parameter 3: an optional number that Validate prefills with the input's cell
                ' size; Execute falls back to that cell size when the text is not numeric.
                pGPParameterEdit = New GPParameterClass
                pGPParameterEdit.DataType = New GPDoubleType
                pGPParameterEdit.Value = New GPDouble
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameterEdit.DisplayName = ResourceLoader.GetString(175764)
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.Name = ResourceLoader.GetString(175795)
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                arr.Add(pGPParameterEdit)

                ' Parameter 4: a new domain object is created so the polyline domain of parameter
                ' 0 stays as it was; this one accepts only point layers, whose spatial reference
                ' Validate compares with the input's.
                pGPParameterEdit = New GPParameterClass
                pGPFeatureLayerDomain = New GPFeatureClassDomain
                pGPFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPoint)
                pGPParameterEdit.DataType = New GPFeatureLayerType
                pGPParameterEdit.Domain = pGPFeatureLayerDomain
                pGPParameterEdit.Value = New GPFeatureLayer
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameterEdit.DisplayName = ResourceLoader.GetString(181915)
                pGPParameterEdit.Name = ResourceLoader.GetString(181956)
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                arr.Add(pGPParameterEdit)


                Return arr
            Catch
                Return Nothing
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Runs the standard validation first, then walks every parameter and replaces the message at
    ''' the same index. Empty values are skipped, because a script can validate all parameters at
    ''' once. Any exception becomes a single error built from Err.Description.
    ''' </summary>
    Private Function ESRI_ArcGIS_Geoprocessing_IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim messages As IGPMessages = New GPMessagesClass
        Try

            ' Resources are checked before any ResourceLoader string is read below.
            NativeMethods.CheckLocalizedResources()

            ' Parameter definitions are built only once and reused by later calls.
            If pArr Is Nothing Then pArr = Me.ESRI_ArcGIS_Geoprocessing_IGPFunction_ParameterInfo

            ' InternalValidate yields one message per parameter, so index j in GetMessage,
            ' ReplaceError and ReplaceWarning refers to the same parameter as the loop.
            messages = pGPUtilities.InternalValidate(pArr, paramvalues, updateValues, True, envMgr)

            Dim pFC As IFeatureClass = Nothing
            Dim pFCLayer As IFeatureClass = Nothing


            ' Stays 0 unless parameter 0 exists and is decoded; because the loop reaches index 0
            ' before index 3, the range checks at j = 3 can use the value found here.
            Dim cellsize As Double
            Dim arrayLength As Integer = pArr.Count - 1
            For j As Integer = 0 To arrayLength
                Dim pGPParameter As IGPParameter = pArr.Element(j)
                Dim pGPParameterRef As IGPParameter = paramvalues.Element(j)
                pValue = pGPUtilities.UnpackGPValue(pGPParameterRef)
                Dim pMsg As IGPMessage = messages.GetMessage(j)
                If pValue.IsEmpty = False Then   'need initial checks here since validate can happen all at once at script level

                    If j = 0 Then

                        If pGPUtilities.Exists(pValue) Then

                            Dim strName As String = pValue.GetAsText
                            If strName.Contains(ResourceLoader.GetString(53818)) = True Then strName = PathNormalizer.ReplaceESRIFieldNames(strName)

                            pGPUtilities.DecodeFeatureLayer(pValue, pFC, Nothing)
                            ' The cell size comes from the decoded input feature class.
                            cellsize = NativeMethods.GetCellSize(pFC)

                            ' The default is written only while the user has not edited parameter
                            ' 3, so a typed value is never replaced; the number is formatted with
                            ' a format string taken from resources.
                            Dim pParameter As IGPParameter3 = paramvalues.Element(3)

                            If pParameter.Altered = False Then
                                Dim pPolyValue As IGPValue
                                pPolyValue = pGPUtilities.UnpackGPValue(pParameter)
                                Dim pMsEa As IGPMessage = pPolyValue.SetAsText((cellsize.ToString(ResourceLoader.GetString(176148))))

                                pGPUtilities.PackGPValue(pPolyValue, pParameter)
                                ' Validation runs again so the messages reflect the newly packed
                                ' value; the collection returned replaces the earlier one, and at
                                ' j = 0 no earlier replacements can be lost.
                                messages = pGPUtilities.InternalValidate(pArr, paramvalues, updateValues, True, envMgr)
                            End If

                        End If

                    ElseIf j = 1 Then

                        Dim strName As String = pValue.GetAsText

                        If strName.Contains(ResourceLoader.GetString(53818)) = True Then
                            strName = PathNormalizer.ReplaceESRIFieldNames(strName)
                        End If

                        ' Classifies the output location; an empty result skips the whole schema
                        ' step, leaving the output value as entered.
                        Dim stRVersion As String = FieldHelper.GetPathType(strName)

                        If stRVersion <> String.Empty Then

                            ' The output schema comes from the fields of the input in parameter 0;
                            ' if that input cannot be decoded as a table, the loop ends and
                            ' parameters 2 to 4 get no checks.
                            Dim pGPDe As IGPParameter3 = paramvalues.Element(0)
                            Dim pValDe As IGPValue = pGPUtilities.UnpackGPValue(pGPDe)
                            Dim pDETable As IDETable = pGPUtilities.DecodeDETable(pValDe)
                            If pDETable Is Nothing Then
                                Exit For
                            Else
                                Dim pDEFeatureClass As IDEFeatureClass = pDETable
                                Dim pFies As IFieldsEdit = pDETable.Fields
                                Dim pClone As IClone = pFies
                                ' Edits happen on a clone, so the input table's own field
                                ' collection is not changed.
                                Dim pFieldsTest As IFieldsEdit = pClone.Clone
                                Dim pNewFies As IFields = Nothing

                                ' Three path types are handled: one uses the file geodatabase
                                ' field builder, two use the shape-table builder, and any other
                                ' type ends the loop with an error on the output.
                                If stRVersion = ResourceLoader.GetString(62093) Then
                                    pNewFies = FieldHelper.CreateFieldsForNewFileGDBTable(pFieldsTest, Nothing)
                                ElseIf stRVersion = ResourceLoader.GetString(66182) Or stRVersion = ResourceLoader.GetString(62112) Then

                                    Dim longIntegersSupported As Boolean = True

                                    ' Rejection happens only when the probe returns True and also
                                    ' reports no long-integer support; if the probe returns False,
                                    ' the flag's initial True stands and the builder runs.
                                    If FieldHelper.TestSDEConnectionForLongIntegers(strName, longIntegersSupported) Then

                                        If longIntegersSupported = False Then
                                            messages.ReplaceError(j, 2, pGPParameter.DisplayName & ResourceLoader.GetString(155214))
                                            Exit For
                                        End If

                                    End If
                                    pNewFies = FieldHelper.CreateFieldsForNewShapeTable(pFieldsTest)
                                Else
                                    messages.ReplaceError(j, 2, pGPParameter.DisplayName & ResourceLoader.GetString(155366))
                                    Exit For
                                End If
                                ' When a builder returns Nothing, the cloned input fields are used
                                ' unchanged.
                                If Not pNewFies Is Nothing Then
                                    pFieldsTest = pNewFies
                                End If

                                ' The output value is cloned, set to polygon geometry, given the
                                ' chosen fields and packed back, so the output shows a polygon
                                ' schema before the tool runs.
                                Dim pCloneName As IClone = pValue
                                Dim outName As IGPValue = pCloneName.Clone
                                Dim outDEName As IDEFeatureClass = outName
                                outDEName.ShapeType = (esriGeometryType.esriGeometryPolygon)
                                pDETable = outDEName
                                pDETable.Fields = pFieldsTest

                                outName = pDETable
                                pGPUtilities.PackGPValue(outName, pGPParameterRef)
                            End If
                        End If

                    ElseIf j = 2 Then


                    ElseIf j = 3 Then
                        ' CDbl throws on non-numeric text, which sends control to the Catch. The
                        ' order of tests matters: negative is an error, zero is a warning, and
                        ' then cell-size ratios are tested with the widest first. With cellsize
                        ' 0.5, 60000 exceeds 50000 (first ratio warning), 600 exceeds 500 (last
                        ' one) and 0.004 is under 0.005 (middle one). Every ratio test is skipped
                        ' when cellsize is 0.
                        If CDbl(pValue.GetAsText) < 0 Then
                            messages.ReplaceError(j, 2, pGPParameter.DisplayName & ResourceLoader.GetString(153445))
                        ElseIf CDbl(pValue.GetAsText) = 0 Then
                            messages.ReplaceWarning(j, ResourceLoader.GetString(176155))
                        ElseIf CDbl(pValue.GetAsText) > cellsize * 100000 And cellsize <> 0 Then
                            messages.ReplaceWarning(j, ResourceLoader.GetString(176282))
                        ElseIf CDbl(pValue.GetAsText) < cellsize / 100 And cellsize <> 0 Then
                            messages.ReplaceWarning(j, ResourceLoader.GetString(176444))
                        ElseIf CDbl(pValue.GetAsText) > cellsize * 1000 And cellsize <> 0 Then
                            messages.ReplaceWarning(j, ResourceLoader.GetString(176602))
                        End If
                    ElseIf j = 4 Then
                        ' The spatial references are compared only when pFC was set at j = 0;
                        ' otherwise the point layer is decoded but not checked.
                        If pGPUtilities.Exists(pValue) Then
                            Dim strName As String = pValue.GetAsText
                            If strName.Contains(ResourceLoader.GetString(53818)) = True Then
                                strName = PathNormalizer.ReplaceESRIFieldNames(strName)
                            End If

                            pGPUtilities.DecodeFeatureLayer(pValue, pFCLayer, Nothing)
                            If pFC Is Nothing = False Then
                                Dim pGeoDataSet As IGeoDataset = pFC
                                Dim pSpatRef As ISpatialReference = pGeoDataSet.SpatialReference
                                pGeoDataSet = pFCLayer
                                Dim pSpatRef2 As ISpatialReference = pGeoDataSet.SpatialReference
                                If NativeMethods.IsSameSpatialReference(pSpatRef, pSpatRef2) = False Then
                                    messages.ReplaceError(j, 2, ResourceLoader.GetString(153277))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' A successful run returns the messages as possibly replaced by the second
            ' InternalValidate and the per-index replacements.
            Return messages

        Catch
            ' The exception text sits between two resource strings and is added as a new error,
            ' not tied to a parameter index.
            messages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return messages
        End Try
    End Function

    ''' <summary>
    ''' Reads each value by the positions fixed in ParameterInfo, unpacking any IGPVariable to its
    ''' underlying value before use. Failures are reported through message rather than thrown.
    ''' </summary>
    Private Sub ESRI_ArcGIS_Geoprocessing_IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Try

            ' This local hides the class field; here it holds the values passed in, not the
            ' parameter definitions.
            Dim pArr As IArray = paramvalues
            Dim pGPParameter As IGPParameter = pArr.Element(0)
            pValue = pGPParameter.Value
            Dim pFC As IFeatureClass = Nothing

            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If

            pGPUtilities.DecodeFeatureLayer(pValue, pFC, Nothing)

            pGPParameter = pArr.Element(1)
            pValue = pGPParameter.Value

            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If

            Dim outputFC As String = pValue.GetAsText
            Dim pEnvGP As IGeoProcessorSettings = envMgr

            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting; otherwise an error is added and the method returns before any license
            ' check or creation.
            If pGPUtilities.Exists(pValue) Then
                If pEnvGP.OverwriteOutput = True Then
                    message.AddWarning(outputFC & ResourceLoader.GetString(153542))
                    pGPUtilities.Delete(pValue)
                Else
                    message.AddError(2, outputFC & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            pGPParameter = pArr.Element(2)
            pValue = pGPParameter.Value

            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If

            ' The cast relies on parameter 2 holding a Boolean value after unpacking.
            Dim pBoolean As IGPBoolean = pValue
            Dim boolProps As Boolean = pBoolean.Value


            pGPParameter = pArr.Element(3)
            pValue = pGPParameter.Value

            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If

            Dim cellSize As Double
            ' Empty or non-numeric text gives the same cell-size default that Validate fills in.
            If IsNumeric(pValue.GetAsText) Then
                cellSize = CDbl(pValue.GetAsText)
            Else
                cellSize = NativeMethods.GetCellSize(pFC)
            End If

            pGPParameter = pArr.Element(4)

            Dim pFCLayer As IFeatureClass = Nothing


            ' An empty optional point layer leaves pFCLayer as Nothing for the creation call.
            If pGPParameter.Value.IsEmpty Then
                pFCLayer = Nothing
            Else

                pValue = pGPParameter.Value

                If TypeOf pValue Is IGPVariable Then
                    pValue = pGPUtilities.UnpackGPValue(pValue)
                End If
                pGPUtilities.DecodeFeatureLayer(pValue, pFCLayer, Nothing)
            End If


            ' Three LookupTables.Offsets entries, one doubled, must add up to exactly 10;
            ' otherwise a license error is shown and nothing is created.
            If (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then

                NativeMethods.ShowLicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A second gate: the edit license level reported by KeyTable must itself be licensed.
            If KeyTable.IsLicensed(KeyTable.GetEditLicenseLevel()) = False Then
                NativeMethods.ShowLicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            Dim strMaxLenField As String = String.Empty
            Dim strActivityName As String = ResourceLoader.GetString(10836)
            ' strMaxLenField starts empty and is appended to the failure message below, so any
            ' text placed in it by this call appears in that error.
            Dim pTable As IFeatureClass = AppPaths.CreatePolygonFeatureClass(pFC, outputFC, boolProps, cellSize, pFCLayer, strMaxLenField)


            ' A Nothing result means creation failed: an error is added and the progress bar shows
            ' the failure text. Both branches end with the same second progress update, passing
            ' False.
            If pTable Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & strActivityName & strMaxLenField)
                DialogHelper.UpdateProgressBar(ResourceLoader.GetString(54021), strActivityName, True)
                DialogHelper.UpdateProgressBar(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                DialogHelper.UpdateProgressBar(ResourceLoader.GetString(54127), strActivityName, True)
                DialogHelper.UpdateProgressBar(ResourceLoader.GetString(54036), "", False)
            End If

        Catch
            ' Errors are not rethrown; the exception text is added to the tool's messages.
            message.AddError(2, ResourceLoader.GetString(181997) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
