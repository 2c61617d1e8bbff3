' Defines a geoprocessing tool that takes a polyline layer, an output feature class path, a
' required length, two optional switches and an optional tolerance, and passes them to
' FeatureClassBuilder.DetectGraphicsFromDangles, which builds the output. ParameterInfo fixes the
' six parameters and their indexes. Validate and Execute both read values by those same indexes,
' so the three must stay in the same order. Validate fills in the tolerance from the input's XY
' tolerance when the user has not changed it, and gives the output a polyline schema. Execute
' reads the values, deletes an existing output if overwriting is allowed, and shows a status
' display around the build.
Option Strict Off
Option Explicit On
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports System.IO
Imports App

Namespace JalneVik
''' <summary>
''' The geoprocessing framework reads ParameterInfo, calls Validate as parameter values change, and
''' calls Execute to run the tool.
''' </summary>
Public Class LORBEVANCleanDangle
    Implements IGPFunction
    Implements IGPToolBackground

#Region "Class Constructor"

    ''' <summary>
    ''' Holds the value currently being checked or read; Validate and Execute overwrite it for each
    ''' parameter, so it has no meaning between calls.
    ''' </summary>
    Private gv As IGPValue
    ''' <summary>
    ''' In Validate this holds the parameter definitions. Execute reads the runtime values from a
    ''' local array.
    ''' </summary>
    Private gParam As IArray
    ''' <summary>
    ''' One shared helper serves every unpack, pack, decode, exists and delete call in this class.
    ''' </summary>
    Private gpUtil As IGPUtilities = New GPUtilitiesClass


#End Region

    ''' <summary>
    ''' The setter discards what is assigned; each read returns the current result of
    ''' NativeMethods.IgnoreLoadPath.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IgnoreLoadPath()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

#Region "IGPFunction Implementations"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(11155)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.FunctionName(9), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1011
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The directory path and the resource string are joined as they are, with no separator
            ' added between them.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(186209)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2348)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing means the framework's default rendering is used for every parameter.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable.ProdLevelGP.
        Return KeyTable.ProdLevelGP()
    End Function

    ''' <summary>
    ''' Builds a new array on every read, in the order 0 input layer, 1 output feature class, 2
    ''' length, 3 and 4 switches, 5 tolerance; Validate and Execute rely on these positions. Any
    ''' exception returns Nothing instead of a partial list.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try


                ' Add parameters
                Dim pParamArray As IArray = New ArrayClass

                '******** Input Line *********
                Dim pFeatureClassDomain As IGPFeatureClassDomain

                Dim pParam As IGPParameterEdit = New GPParameterClass
                pFeatureClassDomain = New GPFeatureClassDomainClass
                ' The domain only accepts polyline layers.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New GPFeatureLayerTypeClass
                pParam.Domain = pFeatureClassDomain
                pParam.Value = New GPFeatureLayerClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(153949)
                pParam.Name = ResourceLoader.GetString(153976)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)


                '*****output line
                pParam = New GPParameterClass
                ' The output starts with no schema; Validate later sets its shape type and fields.
                pParam.DataType = New DEFeatureClassTypeClass
                pParam.Value = New DEFeatureClassClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ResourceLoader.GetString(154003)
                pParam.Name = ResourceLoader.GetString(154044)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                'dangle length 
                pParam = New GPParameterClass
                ' Required length; Validate flags negative values but accepts zero.
                pParam.DataType = New GPDoubleTypeClass
                pParam.Value = New GPDoubleClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(186250)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(186287)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                pParam = New GPParameterClass
                pParam.DataType = New GPBooleanTypeClass
                pParam.Value = New GPBooleanClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(186324)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(186367)
                ' Both switches are optional; Execute reads their Value directly.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                pParam = New GPParameterClass
                pParam.DataType = New GPBooleanTypeClass
                pParam.Value = New GPBooleanClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(186402)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(186451)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                ' Optional tolerance; when left untouched, Validate seeds it with the input's XY
                ' tolerance.
                pParam = New GPParameterClass
                pParam.DataType = New GPDoubleTypeClass
                pParam.Value = New GPDoubleClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ResourceLoader.GetString(186492)
                pParam.Enabled = True
                pParam.Name = ResourceLoader.GetString(175795)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                Return pParamArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim gMsgs As IGPMessages = New GPMessagesClass
        Try
            ' Runs before anything else; if it throws, the Catch below reports the error as a
            ' message instead of validating.
            NativeMethods.CheckArcInfoLicense()
            'Initialize
            Dim gMsg As IGPMessage
            Dim inputClass As IFeatureClass = Nothing
            Dim fc As IFeatureClass = Nothing
            Dim XYTolerance As Double
            Dim es As String
            Dim pParamInfo, pGPParam, pOutGPParam As IGPParameter
            Dim pOutSetBool As IGPValue
            'Update Validate
            If gParam Is Nothing Then
                ' The definitions are built once per instance and then reused on later Validate
                ' calls.
                gParam = ParameterInfo
            End If

            'Call internal validation
            gMsgs = gpUtil.InternalValidate(gParam, paramvalues, updateValues, True, envMgr)

            'Check each of the parameters for basic warnings/errors
            Dim paramIndex As System.Int32
            For paramIndex = 0 To gParam.Count - 1
                Dim pGPDataType As IGPDataType
                Dim pDomain As IGPDomain

                pParamInfo = gParam.Element(paramIndex)
                pGPDataType = pParamInfo.DataType
                pDomain = pParamInfo.Domain
                pGPParam = paramvalues.Element(paramIndex)
                gv = gpUtil.UnpackGPValue(pGPParam)
                gMsg = gMsgs.GetMessage(paramIndex)

                ' Empty values are skipped here; a missing required value is left to
                ' InternalValidate to report.
                If Not gv.IsEmpty() Then
                    'Input Feature Class 
                    If paramIndex = 0 Then
                        ' Check for the type of shapefile only if it exists
                        'Proceed if feature layer can be decoded.
                        If gpUtil.Exists(gv) Then
                            es = gv.GetAsText
                            ' If the text contains the resource marker, only the part before it is
                            ' kept.
                            If es.Contains(ResourceLoader.GetString(53818)) Then es = PathNormalizer.StringBefore(es)
                            gpUtil.DecodeFeatureLayer(gv, inputClass, Nothing)
                            ' This local is only set when index 0 resolves in this same loop.
                            ' Index 5 comes later in the loop and uses it; if the input did not
                            ' resolve, the value stays 0.
                            XYTolerance = NativeMethods.GetXYTolerance(inputClass)

                            ' Initialize set to the default value if it has not been altered
                            pOutGPParam = paramvalues.Element(5)
                            ' The default is only applied while the user has not edited the
                            ' tolerance. It is written as text in the resource format, packed
                            ' back, and validation is run again so the messages reflect the new
                            ' value.
                            If pOutGPParam.Altered = False Then
                                pOutSetBool = gpUtil.UnpackGPValue(pOutGPParam)
                                gMsg = pOutSetBool.SetAsText(XYTolerance.ToString(ResourceLoader.GetString(176148)))
                                gpUtil.PackGPValue(pOutSetBool, pOutGPParam)
                                gMsgs = gpUtil.InternalValidate(gParam, paramvalues, updateValues, True, envMgr)
                            End If


                        End If
                        'Out Feature Class
                    ElseIf paramIndex = 1 Then
                        Dim unSplitLine As String
                        ' For the output, the suffix is stripped and double slashes are
                        ' normalized. The cleaned text then chooses which fields the output schema
                        ' will carry.
                        unSplitLine = gv.GetAsText()
                        If unSplitLine.Contains(ResourceLoader.GetString(53818)) Then unSplitLine = PathNormalizer.StringBefore(unSplitLine)
                        Dim satisfiedValue As String
                        satisfiedValue = FieldHelper.ReplaceDoubleSlash(unSplitLine)

                        If satisfiedValue <> String.Empty Then
                            Dim InFeatureTable As IDETable
                            Dim pGPInputParam As IGPParameter
                            Dim InFeatureClassGPValue As IGPValue
                            pGPInputParam = paramvalues.Element(0)
                            InFeatureClassGPValue = gpUtil.UnpackGPValue(pGPInputParam)
                            InFeatureTable = gpUtil.DecodeDETable(InFeatureClassGPValue)
                            ' If the input cannot be decoded as a table, the messages are returned
                            ' and the output schema is left unchanged.
                            If InFeatureTable Is Nothing Then
                                Return gMsgs
                            End If
                            Dim InFeature As IDEFeatureClass = InFeatureTable
                            Dim InPutFields As IFieldsEdit = InFeatureTable.Fields
                            'Copy the value object
                            Dim gC As IClone = InPutFields
                            ' Working on a clone means the field edits below never change the
                            ' input's own field set.
                            Dim workingFields As IFieldsEdit = gC.Clone

                            Dim allFields As IFields = Nothing 'Create all fields object in runtime variable scope.
                            ' The cleaned value is matched against resource strings. The first
                            ' match copies all fields. The second and third keep only essential
                            ' fields, after the null/empty check on the raw text. Anything else is
                            ' reported as an error on this parameter.
                            Select Case satisfiedValue
                                Case ResourceLoader.GetString(62093)
                                    allFields = FieldHelper.AllFields(CType(workingFields, IFields), Nothing)
                                Case ResourceLoader.GetString(66182), ResourceLoader.GetString(62112)
                                    Dim noLeading As Boolean = True
                                    If FieldHelper.IsStringNullOrEmpty(unSplitLine, noLeading) Then
                                        If Not noLeading Then
                                            gMsgs.ReplaceError(paramIndex, 2, pParamInfo.DisplayName & ResourceLoader.GetString(155214))
                                            Return gMsgs
                                        End If
                                    End If
                                    allFields = FieldHelper.EssentialFields(CType(workingFields, IFields))
                                Case Else
                                    gMsgs.ReplaceError(paramIndex, 2, pParamInfo.DisplayName & ResourceLoader.GetString(155366))
                                    Return gMsgs
                            End Select
                            ' If the helper returned Nothing, the cloned input fields are kept as
                            ' they are.
                            If allFields Is Nothing = False Then workingFields = CType(allFields, IFieldsEdit)
                            'Add the appropriate fields to the Value Table
                            Dim UpdategC As IClone = gv
                            ' The output value is cloned and forced to polyline. It is given the
                            ' chosen fields and packed back into parameter 1, so the schema shows
                            ' on the parameter before the tool runs.
                            Dim pOutFeatureLayer As IGPValue = CType(UpdategC.Clone, IGPValue)
                            Dim OutInPut As IDEFeatureClass = pOutFeatureLayer
                            OutInPut.ShapeType = esriGeometryType.esriGeometryPolyline
                            Dim dE As IDETable = OutInPut

                            dE.Fields = workingFields
                            pOutFeatureLayer = dE
                            gpUtil.PackGPValue(pOutFeatureLayer, pGPParam)
                        End If
                    ElseIf paramIndex = 2 Then
                        ' A negative length becomes an error on this parameter; zero passes.
                        If CDbl(gv.GetAsText) < 0 Then
                            gMsgs.ReplaceError(paramIndex, 2, pParamInfo.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    ElseIf paramIndex = 3 Then
                        'Alternative Third way (boolean)
                    ElseIf paramIndex = 4 Then
                        'create polygon locations
                    ElseIf paramIndex = 5 Then
                        ' Checks run in order and only the first that matches applies. With
                        ' XYTolerance 0.001, a value of 200 gets the first warning because it
                        ' exceeds 100 (×100000), 5 gets the last because it exceeds 1 (×1000), and
                        ' 0.000001 gets the one for being under 0.00001 (÷100). When XYTolerance
                        ' is 0, only the negative and zero checks apply.
                        If CDbl(gv.GetAsText) < 0 Then
                            gMsgs.ReplaceError(paramIndex, 2, pParamInfo.DisplayName & ResourceLoader.GetString(153445))
                        ElseIf CDbl(gv.GetAsText) = 0 Then
                            gMsgs.ReplaceWarning(paramIndex, ResourceLoader.GetString(176155))
                        ElseIf CDbl(gv.GetAsText) > XYTolerance * 100000 And XYTolerance <> 0 Then
                            gMsgs.ReplaceWarning(paramIndex, ResourceLoader.GetString(176282))
                        ElseIf CDbl(gv.GetAsText) < XYTolerance / 100 And XYTolerance <> 0 Then
                            gMsgs.ReplaceWarning(paramIndex, ResourceLoader.GetString(176444))
                        ElseIf CDbl(gv.GetAsText) > XYTolerance * 1000 And XYTolerance <> 0 Then
                            gMsgs.ReplaceWarning(paramIndex, ResourceLoader.GetString(176602))
                        End If
                    End If
                End If
            Next paramIndex

            Return gMsgs

        Catch
            ' Any exception, including a failed license check, becomes one error that includes
            ' Err.Description, and the messages collected so far are returned.
            gMsgs.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return gMsgs
        End Try

    End Function

    ''' <summary>
    ''' Reads the runtime values by the same indexes as ParameterInfo. Each value may arrive as a
    ''' variable that has to be unpacked before it can be used.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim in_feature_class As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try
            ' From here on a local gParam holds the runtime values, read by the same indexes as the
            ' definitions.
            Dim gParam As IArray = paramvalues

            ''''' read the in_feature parameter '''''
            Dim pGPParam As IGPParameter = gParam.Element(0)
            gv = pGPParam.Value

            If TypeOf gv Is IGPVariable Then
                gv = gpUtil.UnpackGPValue(gv)
            End If
            'Decode in in_feature_class (first parameter) to an in_feature_class object (IFeatureClass)
            Dim pQueryFilter As IQueryFilter = Nothing ' Dummy for the decode function
            ' The query filter is passed only because the decode call needs one; it is not used
            ' afterwards.
            gpUtil.DecodeFeatureLayer(gv, in_feature_class, pQueryFilter)

            ' Get the path of the output data
            pGPParam = gParam.Element(1)
            gv = pGPParam.Value
            If TypeOf gv Is IGPVariable Then
                gv = gpUtil.UnpackGPValue(gv)
            End If
            Dim sOutput As String = gv.GetAsText()
            Dim pEnvMgr As IGeoProcessorSettings
            pEnvMgr = envMgr

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered at this point and deleted after the license
            ' checks. If overwriting is off, the tool reports an error and stops before doing any
            ' work.
            If gpUtil.Exists(gv) Then
                If pEnvMgr.OverwriteOutput = True Then
                    pOutVal = gv
                Else
                    message.AddError(2, sOutput & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            ' Get the third parameter, which is a double
            pGPParam = gParam.Element(2)
            gv = pGPParam.Value
            If TypeOf gv Is IGPVariable Then
                gv = gpUtil.UnpackGPValue(gv)
            End If
            ' Under Option Strict Off, the text is converted to Double implicitly, using the
            ' current culture.
            Dim Length As Double = gv.GetAsText()

            'Get the 4th parameter which is A boolean:alternative
            pGPParam = gParam.Element(3)
            gv = pGPParam.Value
            If TypeOf gv Is IGPVariable Then
                gv = gpUtil.UnpackGPValue(gv)
            End If
            Dim pGPdatatypeBoolean As IGPBoolean = gv
            Dim bAlternative As Boolean = pGPdatatypeBoolean.Value

            'Get the 5th parameter which is A boolean:create polygon
            pGPParam = gParam.Element(4)
            gv = pGPParam.Value
            If TypeOf gv Is IGPVariable Then
                gv = gpUtil.UnpackGPValue(gv)
            End If
            pGPdatatypeBoolean = gv
            Dim bCreatePolGTarLoc As Boolean = pGPdatatypeBoolean.Value
            ' Get the sixth parameter, which is a double (or null)
            pGPParam = gParam.Element(5)
            gv = pGPParam.Value
            If TypeOf gv Is IGPVariable Then
                gv = gpUtil.UnpackGPValue(gv)
            End If

            Dim Tolerance As Double
            ' An empty tolerance falls back to the XY tolerance of the input feature class.
            If Not gv.IsEmpty() Then
                If IsNumeric(CDbl(gv.GetAsText)) Then
                    Tolerance = CDbl(gv.GetAsText)
                Else
                    Tolerance = NativeMethods.GetXYTolerance(in_feature_class)
                End If
            Else
                Tolerance = NativeMethods.GetXYTolerance(in_feature_class)
            End If

            'Check the license
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim BadOK As Boolean = NativeMethods.LicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If
            ' A second check, on the current product level, ends the tool the same way.
            If Not KeyTable.HasLicense(KeyTable.ProductLevel()) Then
                Dim BadOK As Boolean = NativeMethods.LicenseError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A warning names the output before it is deleted, so the log shows that it was
            ' replaced.
            If pOutVal IsNot Nothing Then
                message.AddWarning(sOutput & ResourceLoader.GetString(153542))
                gpUtil.Delete(pOutVal)
            End If

            Dim StartIdent As String = ResourceLoader.GetString(155425)
            Dim strIdentifier As String = Me.DisplayName
            Dim strMsg, strStatusDisp As String
            Dim bStatusDisp As Boolean

            strMsg = ResourceLoader.GetString(155480)
            bStatusDisp = True
            ' The status display is opened before the long build. bProgressOpen lets the Catch
            ' close it if something throws.
            DialogHelper.SetStatusDisplay(strMsg, strIdentifier, bStatusDisp)
            bProgressOpen = True
            ' Does all the real work and returns Nothing on failure. The output is written at
            ' sOutput with the length, switches and tolerance read above.
            Dim outputFC As IFeatureClass = FeatureClassBuilder.DetectGraphicsFromDangles(in_feature_class, sOutput, Length, bAlternative, bCreatePolGTarLoc, Tolerance)
            ' On failure an error is added, the status shows a failure text, and the display is
            ' then closed with an empty identifier.
            If outputFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & strIdentifier & StartIdent)
                strMsg = ResourceLoader.GetString(54021)
                bStatusDisp = True
                DialogHelper.SetStatusDisplay(strMsg, strIdentifier, bStatusDisp)

                strMsg = ResourceLoader.GetString(54036)
                strStatusDisp = ""
                bStatusDisp = False
                DialogHelper.SetStatusDisplay(strMsg, strStatusDisp, bStatusDisp)
                Return
            Else
                ' On success the status shows a completion text and is then closed the same way.
                strMsg = ResourceLoader.GetString(54127)
                bStatusDisp = True
                bStatusDisp = DialogHelper.SetStatusDisplay(strMsg, strIdentifier, bStatusDisp)
                strMsg = ResourceLoader.GetString(54036)
                strStatusDisp = ""
                bStatusDisp = False
                bStatusDisp = DialogHelper.SetStatusDisplay(strMsg, strStatusDisp, bStatusDisp)
            End If
        Catch Ex As Exception
            ' Any exception becomes one error with Err.Description. The status display is closed
            ' only if it had been opened, so an early failure does not try to close something that
            ' was never shown.
            message.AddError(2, ResourceLoader.GetString(183700) & Err.Description)
            If bProgressOpen Then DialogHelper.SetStatusDisplay(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

#End Region


End Class
End Namespace
