' Implements a geoprocessing tool that computes the length of polygon or polyline features and
' stores it in a numeric field, handing the actual calculation to
' LengthCalculator.CalculateLength. ParameterInfo defines five positional parameters: the input
' layer, an optional output spatial reference, an optional unit, an optional length field, and a
' derived output feature class. Validate reads the parameter values by the same indexes. It adds
' the target field to a cloned copy of the input schema and packs that copy into the derived
' output, and it checks whether the input can be projected to the chosen spatial reference.
' Execute reads the same indexes, fills blank unit and field values with defaults that match
' Validate, and runs the calculation. The parameter order is therefore a contract shared by all
' three members.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANCalculateLength
    Implements IGPFunction
    Implements IGPToolBackground
    ''' <summary>
    ''' Scratch holder for the unpacked value currently being examined; Validate and Execute both
    ''' overwrite it for each parameter, so it carries no meaning between calls.
    ''' </summary>
    Private ligpVariant As IGPValue
    ''' <summary>
    ''' Lazily filled cache of the parameter definitions, built on the first Validate call; if
    ''' ParameterInfo fails and returns Nothing, it stays Nothing and a rebuild is attempted on the
    ''' next call.
    ''' </summary>
    Private laryParameterInfo As IArray
    ''' <summary>
    ''' One utilities instance, shared by Validate and Execute, for unpacking, decoding and packing
    ''' geoprocessing values.
    ''' </summary>
    Private gGPUtilities As GPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' Any value assigned is discarded, so the getter's answer always comes from
    ''' NativeMethods.CanRunInBackground.
    ''' </summary>
    Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    Private ReadOnly Property IGPFunction_DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.ane(17107)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim lint As Integer = 38
            Return CType(NameFactory.GetFunctionName(lint), IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1139
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application's install directory with a resource-defined file
            ' name appended.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.ane(127195)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.ane(166226)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.ane(3172)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get

    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The tool reports itself as licensed unconditionally; no license check happens here.
        Return True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' This UID becomes the ControlCLSID of the field parameter below, so the field is
            ' edited through that control rather than the default one.
            Dim lpUID As New UID
            Try

                lpUID.Value = ResourceLoader.ane(152444)
                Dim laryParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim lpGPParam As IGPParameterEdit = New GPParameter
                ' The domain admits polygon and polyline feature classes only, so point layers are
                ' rejected at validation time.
                Dim pgpFeatClsDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                pgpFeatClsDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pgpFeatClsDomain.AddType(esriGeometryType.esriGeometryPolyline)

                lpGPParam.DataType = New GPFeatureLayerType
                lpGPParam.Domain = pgpFeatClsDomain
                lpGPParam.Value = New GPFeatureLayer
                lpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lpGPParam.DisplayName = ResourceLoader.ane(153949)
                lpGPParam.Name = ResourceLoader.ane(153976)
                lpGPParam.Enabled = True
                lpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                laryParameters.Add(lpGPParam)

                ' Index 1, the optional spatial reference; if it is left empty, Execute measures
                ' in the input's own spatial reference.
                lpGPParam = New GPParameter
                lpGPParam.DataType = New GPSpatialReferenceType
                lpGPParam.Value = New GPSpatialReference
                lpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lpGPParam.DisplayName = ResourceLoader.ane(164621)
                lpGPParam.Enabled = True
                lpGPParam.Name = ResourceLoader.ane(164682)
                lpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                laryParameters.Add(lpGPParam)

                ' Index 2, the unit; the name given to AddDependency matches the input parameter's
                ' name, which ties this parameter to the chosen layer.
                lpGPParam = New GPParameter

                lpGPParam.DataType = New GPStringType
                lpGPParam.Value = New GPString
                lpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lpGPParam.DisplayName = ResourceLoader.ane(164727)
                lpGPParam.Enabled = True
                lpGPParam.Name = ResourceLoader.ane(164752)
                lpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                lpGPParam.AddDependency(ResourceLoader.ane(153976))
                Dim lplngUnitCodedValue As IGPCodedValueDomain = New GPCodedValueDomain
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(55435), ResourceLoader.ane(55435))
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(53707), ResourceLoader.ane(53707))
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(53796), ResourceLoader.ane(53796))
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(53774), ResourceLoader.ane(53774))
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(53785), ResourceLoader.ane(53785))
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(53805), ResourceLoader.ane(53805))
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(53728), ResourceLoader.ane(53728))
                lplngUnitCodedValue.AddStringCode(ResourceLoader.ane(53751), ResourceLoader.ane(53751))
                ' The empty code lets the unit be left blank; Execute then substitutes the first
                ' unit listed above.
                lplngUnitCodedValue.AddStringCode("", "")
                lpGPParam.Domain = lplngUnitCodedValue
                laryParameters.Add(lpGPParam)

                ' Index 3, the length field; its dependency on the input layer means the offered
                ' fields come from that layer, limited to the four numeric types below.
                lpGPParam = New GPParameter

                lpGPParam.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                Dim lpfieldType As IGPFieldDomain = New GPFieldDomain
                lpfieldType.AddType(esriFieldType.esriFieldTypeSmallInteger)
                lpfieldType.AddType(esriFieldType.esriFieldTypeInteger)
                lpfieldType.AddType(esriFieldType.esriFieldTypeSingle)
                lpfieldType.AddType(esriFieldType.esriFieldTypeDouble)

                lpGPParam.Domain = lpfieldType
                lpGPParam.Value = New ESRI.ArcGIS.Geodatabase.Field
                lpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lpGPParam.DisplayName = ResourceLoader.ane(166275)
                lpGPParam.Enabled = True
                lpGPParam.AddDependency(ResourceLoader.ane(153976))
                lpGPParam.Name = ResourceLoader.ane(166300)
                lpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                lpGPParam.ControlCLSID = lpUID
                laryParameters.Add(lpGPParam)

                ' Index 4, a derived output; it is never typed in by the user, and Validate fills
                ' it by packing a modified copy of the input.
                lpGPParam = New GPParameter
                lpGPParam.DataType = New DEFeatureClassType
                lpGPParam.Value = New DEFeatureClass
                lpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                lpGPParam.DisplayName = ResourceLoader.ane(154003)
                lpGPParam.Enabled = True
                lpGPParam.Name = ResourceLoader.ane(154044)
                lpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                laryParameters.Add(lpGPParam)

                Return laryParameters
            Catch
                ' Any failure while building the definitions yields Nothing; in Validate this
                ' makes the later Count access throw, which its Catch reports as an error.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim lngCounter As Integer

        Dim lpFeatureCls As IFeatureClass = Nothing
        Dim lpParam As IGPParameter
        Dim lpEnumGPParam As IGPParameter
        Dim lpGPMessage As IGPMessage
        Dim strErrDescription As String = String.Empty

        Dim lpGPMessages As IGPMessages = New GPMessages
        Try
            Call NativeMethods.hu()
            If laryParameterInfo Is Nothing Then
                laryParameterInfo = IGPFunction_ParameterInfo
            End If

            ' InternalValidate performs the standard checks and returns one message per parameter;
            ' the loop below replaces messages by the same index, so definition order and value
            ' order must match.
            lpGPMessages = gGPUtilities.InternalValidate(laryParameterInfo, paramvalues, updateValues, True, envMgr)
            For lngCounter = 0 To laryParameterInfo.Count - 1
                lpParam = laryParameterInfo.Element(lngCounter)
                lpEnumGPParam = paramvalues.Element(lngCounter)
                ligpVariant = gGPUtilities.UnpackGPValue(lpEnumGPParam)
                lpGPMessage = lpGPMessages.GetMessage(lngCounter)

                ' Only parameters with a value get the extra checks; empty ones drop to the Else
                ' branch.
                If ligpVariant.IsEmpty = False Then
                    Select Case lngCounter
                        Case 0
                            ' lpFeatureCls is only decoded when the input exists, and it stays
                            ' Nothing otherwise; case 1 depends on it, so index 0 must be
                            ' processed before index 1.
                            If gGPUtilities.Exists(ligpVariant) Then
                                Dim lstrWhere As String = ligpVariant.GetAsText
                                If lstrWhere.Contains(ResourceLoader.ane(53818)) = True Then

                                    lstrWhere = PathNormalizer.Normalize(lstrWhere)
                                End If
                                gGPUtilities.DecodeFeatureLayer(ligpVariant, lpFeatureCls, Nothing)
                            End If
                            ' The input value is cloned so the schema edits below change only the
                            ' copy that becomes the derived output, not the input parameter's
                            ' value.
                            Dim CloneValue As IClone = ligpVariant
                            Dim ValueInput As IGPValue = CType(CloneValue.Clone, IGPValue)
                            Dim pDETable As IDETable = gGPUtilities.DecodeDETable(ValueInput)

                            If pDETable IsNot Nothing Then
                                Dim pFieldsEdit As IFieldsEdit = CType(pDETable.Fields, IFieldsEdit)
                                Dim lpValueParam As IGPParameter = paramvalues.Element(3)
                                Dim pGPvalue As IGPValue = gGPUtilities.UnpackGPValue(lpValueParam)

                                ' With no field chosen, the default field name that Execute also
                                ' falls back to is added as a Double if the input lacks it.
                                If pGPvalue.IsEmpty Then
                                    Dim intindex As Integer = pFieldsEdit.FindField(ResourceLoader.ane(82458))
                                    If intindex = -1 Then
                                        Dim pAddField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                        pAddField.Name = ResourceLoader.ane(82458)
                                        pAddField.Type = esriFieldType.esriFieldTypeDouble
                                        pFieldsEdit.AddField(pAddField) 'Add the new field to the fields collection.
                                    End If
                                Else
                                    Dim pValue As String = pGPvalue.GetAsText
                                    Dim intindex As Integer = pDETable.Fields.FindField(pValue)

                                    ' A named field that does not exist yields a warning on
                                    ' parameter 3 and is added to the output schema as a Double,
                                    ' matching what the calculation will produce.
                                    If intindex = -1 Then
                                        lpGPMessages.ReplaceWarning(3, ResourceLoader.ane(164819))
                                        Dim pAddField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                        pAddField.Name = pValue
                                        pAddField.Type = esriFieldType.esriFieldTypeDouble
                                        pFieldsEdit.AddField(pAddField) 'Add the new field to the fields collection.
                                    Else
                                        Dim pFields As ESRI.ArcGIS.Geodatabase.IField = pDETable.Fields.Field(intindex)
                                        ' An existing field of another numeric type, for example
                                        ' an Integer field, only triggers a warning; the schema is
                                        ' left as it is.
                                        If pFields.Type <> esriFieldType.esriFieldTypeDouble Then
                                            lpGPMessages.ReplaceWarning(3, ResourceLoader.ane(164906))
                                        End If

                                    End If


                                End If
                                ' Writing the edited fields back lets the derived output advertise
                                ' the length field before the tool runs.
                                pDETable.Fields = CType(pFieldsEdit, IFields)
                                Dim ValueOut As IGPParameter = paramvalues.Element(4)
                                Call gGPUtilities.PackGPValue(ValueInput, ValueOut)
                                ' The output is packed only when the input could be decoded as a
                                ' table; otherwise parameter 4 keeps its previous value.
                                Continue For

                            End If

                        Case 1
                            If TypeOf ligpVariant Is IGPVariable Then ligpVariant = gGPUtilities.UnpackGPValue(ligpVariant)
                            Dim lpGPSpatRef As IGPSpatialReference = ligpVariant

                            Dim lpSpatRef As ISpatialReference = lpGPSpatRef.SpatialReference

                            If lpFeatureCls Is Nothing = False Then
                                Dim lpInputFeatureCls As IGeoDataset = lpFeatureCls
                                Dim lpFeatClsSpatRef As ISpatialReference = lpInputFeatureCls.SpatialReference
                                ' An impossible projection becomes an error with code 2 on this
                                ' parameter; a valid target that is geographic or unknown gets a
                                ' warning instead, because lengths in such systems may not be in
                                ' linear units.
                                If NativeMethods.CanProject(lpFeatClsSpatRef, lpSpatRef) = False Then
                                    Call lpGPMessages.ReplaceError(lngCounter, 2, ResourceLoader.ane(165044))
                                Else
                                    If TypeOf lpSpatRef Is IGeographicCoordinateSystem Then
                                        lpGPMessages.ReplaceWarning(lngCounter, ResourceLoader.ane(166325))
                                    ElseIf TypeOf lpSpatRef Is IUnknownCoordinateSystem Then
                                        lpGPMessages.ReplaceWarning(lngCounter, ResourceLoader.ane(166531))
                                    End If
                                End If
                            End If
                        ' Cases 2 to 4 need no checks beyond those of InternalValidate.
                        Case 2

                        Case 3

                        Case 4

                    End Select
                Else
                    Select Case lngCounter
                        ' Without an output spatial reference, lengths are measured in the input's
                        ' own system, so a geographic input gets a warning here; this too needs
                        ' lpFeatureCls from index 0.
                        Case 1
                            If Not lpFeatureCls Is Nothing Then
                                Dim lpInputFeatureCls As IGeoDataset = lpFeatureCls
                                Dim lpSpatRef As ISpatialReference = lpInputFeatureCls.SpatialReference
                                If TypeOf lpSpatRef Is IGeographicCoordinateSystem Then
                                    lpGPMessages.ReplaceWarning(lngCounter, ResourceLoader.ane(166713))
                                End If
                            End If
                    End Select
                End If
            Next
            Return lpGPMessages    ' Return tool Generated messages
        Catch
            ' An exception adds an error wrapping Err.Description between two resource strings,
            ' and the messages already collected are returned with it.
            lpGPMessages.AddError(2, ResourceLoader.ane(153516) & Err.Description & ResourceLoader.ane(153523))
            Return lpGPMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim lpInputFeatureCls As IFeatureClass = Nothing    ' Input Feature Class
        Dim blnLengthAdded As Boolean
        Dim strStringUnit As String    ' Unit of Length as String 
        Dim strLengthField As String   ' Length field name
        Dim lpSpatRef As ISpatialReference = Nothing

        Try
            ' This local shadows the cached field of the same name; here it holds the run-time
            ' values, not the definitions.
            Dim laryParameterInfo As IArray = paramvalues
            Dim lpGPParam As IGPParameter
            Dim lpGPOutputSpatRef As IGPSpatialReference
            lpGPParam = laryParameterInfo.Element(0)
            ' Each parameter value may arrive as a variable, so it is unwrapped before it is
            ' decoded or read as text.
            ligpVariant = lpGPParam.Value
            If TypeOf ligpVariant Is IGPVariable Then ligpVariant = gGPUtilities.UnpackGPValue(ligpVariant)
            gGPUtilities.DecodeFeatureLayer(ligpVariant, lpInputFeatureCls, Nothing)


            lpGPParam = laryParameterInfo.Element(1)
            ligpVariant = lpGPParam.Value
            If TypeOf ligpVariant Is IGPVariable Then ligpVariant = gGPUtilities.UnpackGPValue(ligpVariant)
            ' A requested spatial reference is used only if the input can be projected to it;
            ' otherwise a warning is added and the input's own reference is used, so the run
            ' continues instead of failing.
            If ligpVariant.IsEmpty = False Then
                lpGPOutputSpatRef = ligpVariant
                lpSpatRef = lpGPOutputSpatRef.SpatialReference
                Dim lpFeatClsSpatRef As IGeoDataset = lpInputFeatureCls
                Dim lpInputFCSpatRef As ISpatialReference = lpFeatClsSpatRef.SpatialReference
                If NativeMethods.CanProject(lpInputFCSpatRef, lpSpatRef) = False Then
                    Call message.AddWarning(ResourceLoader.ane(165844))
                    lpSpatRef = lpInputFCSpatRef
                End If
            Else
                Dim lpFeatClsSpatRef As IGeoDataset = lpInputFeatureCls
                lpSpatRef = lpFeatClsSpatRef.SpatialReference
            End If

            lpGPParam = laryParameterInfo.Element(2)
            ligpVariant = lpGPParam.Value
            If TypeOf ligpVariant Is IGPVariable Then ligpVariant = gGPUtilities.UnpackGPValue(ligpVariant)
            ' A blank unit falls back to the first unit of the coded domain, the same one listed
            ' first in ParameterInfo.
            strStringUnit = ligpVariant.GetAsText
            If Len(strStringUnit) = 0 Then
                strStringUnit = ResourceLoader.ane(55435)
            End If

            lpGPParam = laryParameterInfo.Element(3)
            ligpVariant = lpGPParam.Value
            If TypeOf ligpVariant Is IGPVariable Then ligpVariant = gGPUtilities.UnpackGPValue(ligpVariant)
            ' A blank field name falls back to the same default name that Validate adds to the
            ' output schema, so the field it adds and the field that is written agree.
            strLengthField = ligpVariant.GetAsText
            If Len(strLengthField) = 0 Then
                strLengthField = ResourceLoader.ane(82458)
            End If
            ' When this sum of LookupTables.Offsets entries is anything other than 10, the
            ' calculation is skipped, and no error is added to message.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Call NativeMethods.ht(ResourceLoader.ane(148))
                Exit Sub
            Else
                Dim szErrDescription As String = String.Empty
                ' CalculateLength returns False on failure and puts the reason into szErrDescription, which is
                ' passed on as an error.
                blnLengthAdded = LengthCalculator.CalculateLength(lpInputFeatureCls, lpSpatRef, strStringUnit, strLengthField, szErrDescription)
                If blnLengthAdded = False Then
                    message.AddError(2, ResourceLoader.ane(166927) & szErrDescription)
                    Exit Sub
                End If
            End If
        Catch
            ' Any exception during the run is turned into an error message instead of propagating
            ' to the caller.
            message.AddError(2, ResourceLoader.ane(167014) & Err.Description)
            Exit Sub
        End Try

    End Sub

End Class
End Namespace
